' Loads the active hSite rows, sorted by SiteName, into a DataTable named hSite. The parameterless
' overload opens its own connection from g_strConnectionString and passes it to the overload that
' runs the query on a connection the caller owns.
Imports System.Data.SqlClient

Public Class clsDBhSite
    Friend Shared Function GetSiteDataTable() As DataTable
        Try
            Using sqlConn As New SqlConnection(g_strConnectionString)
                sqlConn.Open()
                ' The connection is opened before the call; the Using block disposes it even if
                ' the query throws.
                GetSiteDataTable = GetSiteDataTable(sqlConn)
                sqlConn.Close()
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBhSite.GetSiteDataTable: Error selecting record to table ""hSite"": " + ex.Message, ex)
        End Try
    End Function
    Friend Shared Function GetSiteDataTable(ByVal sqlConn As SqlConnection) As DataTable
        Try
            Dim sqlSelect As String = "SELECT SiteID, SiteCode, SiteName FROM hSite " + _
                "WHERE IsActive=1 ORDER BY SiteName"
            Using sqlCmd As New SqlCommand(sqlSelect, sqlConn)
                Using sqlDA As New SqlDataAdapter(sqlCmd)
                    ' Fill returns an empty table when no site is active.
                    GetSiteDataTable = New DataTable("hSite")
                    sqlDA.Fill(GetSiteDataTable)
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBhSite.GetSiteDataTable: Error selecting record to table ""hSite"": " + ex.Message, ex)
        End Try
    End Function
End Class
