Imports System.Data.SqlClient

''' <summary>
''' Shared helpers used at start-up and by the data layer.
''' </summary>
Public Class clsMethods
    ''' <summary>
    ''' True when a connection with the given string opens; any failure, an empty or malformed
    ''' string included, gives False.
    ''' </summary>
    Friend Shared Function ConnectToDatabase(ByVal strConnectionString As String) As Boolean
        Try
            Using sqlConn As New SqlConnection(strConnectionString)
                sqlConn.Open()
                sqlConn.Close()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The date that the text holds in the current culture, or Nothing when it holds none.
    ''' </summary>
    Friend Shared Function ParseDate(ByVal strDate As String) As Date?
        Dim dtResult As Date
        If Date.TryParse(strDate, dtResult) Then Return dtResult
        Return Nothing
    End Function
End Class
