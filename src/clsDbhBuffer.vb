' Inserts and updates rows of the hBuffer SQL Server table through parameterized statements. Each
' operation comes in up to three forms: one opens and closes its own connection from
' g_strConnectionString, one runs on a connection the caller has already opened, and one also
' enlists the command in the caller's SqlTransaction. Each Insert form comes as a pair. One
' variant creates the BufferID with Guid.NewGuid and returns it; the other writes a BufferID the
' caller supplies. The two nullable fields are sent as DBNull when they have no value. Every
' method rethrows a thread abort unchanged and wraps any other failure in an ApplicationException
' that names the method and the table.
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Threading

Partial Friend NotInheritable Class clsDbhBuffer

#Region "Insert"

  ''' <summary>
  ''' Inserts one row on a private connection and returns the BufferID it generated, so the caller
  ''' can later pass that key to Update without reading the row back.
  ''' </summary>
  Friend Shared Function Insert( _
    strBufferBatch As String, _
    strBufferRFID As String, _
    strBufferReaderName As String, _
    strBufferReaderCode As String, _
    strBufferDirection As String, _
    decBufferLatitude As Decimal, _
    decBufferLongitude As Decimal, _
    dtBufferCreated As Date, _
    blnBufferIsSent As Boolean?, _
    dtBufferSentDateTime As Date? _
    ) As Guid

    ' The Try covers building the statement, opening the connection and executing it, so a bad
    ' connection string, a network failure or a constraint violation all reach the same wrapping
    ' handler.
    Try
      Dim strSQL As String = "INSERT INTO [hBuffer] ([BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]) VALUES (@BufferID, @BufferBatch, @BufferRFID, @BufferReaderName, @BufferReaderCode, @BufferDirection, @BufferLatitude, @BufferLongitude, @BufferCreated, @BufferIsSent, @BufferSentDateTime)"
      ' The key is generated on the client before the insert, which lets the method return it with
      ' no second query. Each call produces a different value, so calling twice with the same
      ' arguments inserts two separate rows.
      Dim guidBufferID As Guid = Guid.NewGuid()

      ' Using disposes the connection even when ExecuteNonQuery throws. Open must come before the
      ' command runs because SqlCommand requires an open connection.
      Using scConnection As New SqlConnection(g_strConnectionString)
        scConnection.Open()
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
          ' String arguments are assigned directly. Unlike the two nullable fields below, a
          ' Nothing string is not mapped to DBNull here.
          scCommand.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
          scCommand.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
          scCommand.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
          scCommand.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
          scCommand.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
          scCommand.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
          scCommand.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
          ' The parameter is typed as SQL datetime, which does not reach back as far as the
          ' default Date value. An unset dtBufferCreated therefore fails when the command executes
          ' and surfaces as the wrapped ApplicationException.
          scCommand.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
          ' A Boolean? with no value becomes DBNull, so the column is stored as NULL. For example,
          ' Nothing gives NULL, True gives 1 and False gives 0.
          If Not blnBufferIsSent.HasValue Then
            scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
          End If
          ' The same NULL mapping applies to the sent time. A row that has not been sent yet can
          ' pass Nothing here and Nothing for the flag above.
          If Not dtBufferSentDateTime.HasValue Then
            scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
          End If
          ' The affected-row count is ignored. Success means only that the statement ran without
          ' raising an error.
          scCommand.ExecuteNonQuery()
        End Using
        ' The explicit Close is redundant with the disposal at End Using, so it does no harm if an
        ' exception skips it.
        scConnection.Close()
      End Using

      ' This line is reached only after ExecuteNonQuery returns, so a returned Guid always refers
      ' to a row the statement inserted.
      Return guidBufferID

    Catch ex As ThreadAbortException
      ' This Catch is listed before the general one because Exception would also match a thread
      ' abort. Rethrowing keeps the abort unwrapped, so callers still see a ThreadAbortException.
      Throw
    Catch ex As Exception
      ' The original exception is kept as InnerException, so the SQL error number and stack stay
      ' available beneath the prefixed message.
      Throw New ApplicationException("clsDbhBuffer.Insert: Error inserting record to table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Function

  ''' <summary>
  ''' Inserts one row on a private connection using a BufferID the caller chooses. Whether that key
  ''' collides with an existing row depends on the caller and the table, since nothing is checked
  ''' here.
  ''' </summary>
  Friend Shared Sub Insert( _
    guidBufferID As Guid, _
    strBufferBatch As String, _
    strBufferRFID As String, _
    strBufferReaderName As String, _
    strBufferReaderCode As String, _
    strBufferDirection As String, _
    decBufferLatitude As Decimal, _
    decBufferLongitude As Decimal, _
    dtBufferCreated As Date, _
    blnBufferIsSent As Boolean?, _
    dtBufferSentDateTime As Date? _
    )

    Try
      Dim strSQL As String = "INSERT INTO [hBuffer] ([BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]) VALUES (@BufferID, @BufferBatch, @BufferRFID, @BufferReaderName, @BufferReaderCode, @BufferDirection, @BufferLatitude, @BufferLongitude, @BufferCreated, @BufferIsSent, @BufferSentDateTime)"

      ' Same connection lifetime as the generating overload: the connection is opened here and
      ' disposed when this call ends.
      Using scConnection As New SqlConnection(g_strConnectionString)
        scConnection.Open()
        Using scCommand As New SqlCommand(strSQL, scConnection)
          ' The caller's key is written unchanged, with no new value generated.
          scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
          scCommand.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
          scCommand.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
          scCommand.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
          scCommand.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
          scCommand.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
          scCommand.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
          scCommand.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
          scCommand.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
          If Not blnBufferIsSent.HasValue Then
            scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
          End If
          If Not dtBufferSentDateTime.HasValue Then
            scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
          End If
          scCommand.ExecuteNonQuery()
        End Using
        scConnection.Close()
      End Using

    Catch ex As ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbhBuffer.Insert: Error inserting record to table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Sub

#End Region

#Region "Insert scConnection"

  ''' <summary>
  ''' Inserts on the caller's connection and returns a generated BufferID. Open is never called and
  ''' the connection is not closed here, so the caller must pass an open connection and keeps
  ''' ownership of it. If that connection has a pending local transaction, use the stTransaction
  ''' overloads, because SqlClient rejects a command on such a connection that is not given the
  ''' transaction.
  ''' </summary>
  Friend Shared Function Insert( _
    scConnection As SqlConnection, _
    strBufferBatch As String, _
    strBufferRFID As String, _
    strBufferReaderName As String, _
    strBufferReaderCode As String, _
    strBufferDirection As String, _
    decBufferLatitude As Decimal, _
    decBufferLongitude As Decimal, _
    dtBufferCreated As Date, _
    blnBufferIsSent As Boolean?, _
    dtBufferSentDateTime As Date? _
    ) As Guid

    Try
      Dim strSQL As String = "INSERT INTO [hBuffer] ([BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]) VALUES (@BufferID, @BufferBatch, @BufferRFID, @BufferReaderName, @BufferReaderCode, @BufferDirection, @BufferLatitude, @BufferLongitude, @BufferCreated, @BufferIsSent, @BufferSentDateTime)"
      Dim guidBufferID As Guid = Guid.NewGuid()

      ' Only the command is disposed at End Using. The caller's connection stays open for further
      ' calls.
      Using scCommand As New SqlCommand(strSQL, scConnection)
        scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
        scCommand.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
        scCommand.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
        scCommand.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
        scCommand.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
        scCommand.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
        scCommand.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
        scCommand.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
        scCommand.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
        If Not blnBufferIsSent.HasValue Then
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
        End If
        If Not dtBufferSentDateTime.HasValue Then
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
        End If
        scCommand.ExecuteNonQuery()
      End Using

      ' The key is returned only after the insert has executed on the caller's connection.
      Return guidBufferID

    Catch ex As ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbhBuffer.Insert: Error inserting record to table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Function

  ''' <summary>
  ''' Inserts on the caller's open connection with a caller-supplied BufferID. The ownership and
  ''' transaction rules are the same as for the generating overload above.
  ''' </summary>
  Friend Shared Sub Insert( _
    scConnection As SqlConnection, _
    guidBufferID As Guid, _
    strBufferBatch As String, _
    strBufferRFID As String, _
    strBufferReaderName As String, _
    strBufferReaderCode As String, _
    strBufferDirection As String, _
    decBufferLatitude As Decimal, _
    decBufferLongitude As Decimal, _
    dtBufferCreated As Date, _
    blnBufferIsSent As Boolean?, _
    dtBufferSentDateTime As Date? _
    )

    Try
      Dim strSQL As String = "INSERT INTO [hBuffer] ([BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]) VALUES (@BufferID, @BufferBatch, @BufferRFID, @BufferReaderName, @BufferReaderCode, @BufferDirection, @BufferLatitude, @BufferLongitude, @BufferCreated, @BufferIsSent, @BufferSentDateTime)"

      Using scCommand As New SqlCommand(strSQL, scConnection)
        scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
        scCommand.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
        scCommand.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
        scCommand.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
        scCommand.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
        scCommand.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
        scCommand.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
        scCommand.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
        scCommand.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
        If Not blnBufferIsSent.HasValue Then
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
        End If
        If Not dtBufferSentDateTime.HasValue Then
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
        End If
        scCommand.ExecuteNonQuery()
      End Using

    Catch ex As ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbhBuffer.Insert: Error inserting record to table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Sub

#End Region

#Region "Insert stTransaction"

  ''' <summary>
  ''' Inserts inside the caller's transaction and returns a generated BufferID. Committing or
  ''' rolling back is left to the caller. After a rollback, the returned Guid refers to a row that
  ''' was never kept.
  ''' </summary>
  Friend Shared Function Insert( _
    scConnection As SqlConnection, _
    stTransaction As SqlTransaction, _
    strBufferBatch As String, _
    strBufferRFID As String, _
    strBufferReaderName As String, _
    strBufferReaderCode As String, _
    strBufferDirection As String, _
    decBufferLatitude As Decimal, _
    decBufferLongitude As Decimal, _
    dtBufferCreated As Date, _
    blnBufferIsSent As Boolean?, _
    dtBufferSentDateTime As Date? _
    ) As Guid

    Try
      Dim strSQL As String = "INSERT INTO [hBuffer] ([BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]) VALUES (@BufferID, @BufferBatch, @BufferRFID, @BufferReaderName, @BufferReaderCode, @BufferDirection, @BufferLatitude, @BufferLongitude, @BufferCreated, @BufferIsSent, @BufferSentDateTime)"
      Dim guidBufferID As Guid = Guid.NewGuid()

      ' Passing the transaction to the constructor enlists the command in it. The transaction must
      ' belong to scConnection, otherwise SqlClient throws when the command executes.
      Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
        scCommand.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
        scCommand.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
        scCommand.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
        scCommand.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
        scCommand.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
        scCommand.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
        scCommand.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
        scCommand.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
        If Not blnBufferIsSent.HasValue Then
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
        End If
        If Not dtBufferSentDateTime.HasValue Then
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
        End If
        scCommand.ExecuteNonQuery()
      End Using

      ' The returned key is valid only within the caller's transaction until that transaction
      ' commits.
      Return guidBufferID

    Catch ex As ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbhBuffer.Insert: Error inserting record to table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Function

  ''' <summary>
  ''' Inserts inside the caller's transaction with a caller-supplied BufferID. Several of these
  ''' calls can be grouped so that they are all kept or all discarded together.
  ''' </summary>
  Friend Shared Sub Insert( _
    scConnection As SqlConnection, _
    stTransaction As SqlTransaction, _
    guidBufferID As Guid, _
    strBufferBatch As String, _
    strBufferRFID As String, _
    strBufferReaderName As String, _
    strBufferReaderCode As String, _
    strBufferDirection As String, _
    decBufferLatitude As Decimal, _
    decBufferLongitude As Decimal, _
    dtBufferCreated As Date, _
    blnBufferIsSent As Boolean?, _
    dtBufferSentDateTime As Date? _
    )

    Try
      Dim strSQL As String = "INSERT INTO [hBuffer] ([BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]) VALUES (@BufferID, @BufferBatch, @BufferRFID, @BufferReaderName, @BufferReaderCode, @BufferDirection, @BufferLatitude, @BufferLongitude, @BufferCreated, @BufferIsSent, @BufferSentDateTime)"

      ' The command joins the caller's transaction, so this insert is undone if the caller rolls
      ' back.
      Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
        scCommand.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
        scCommand.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
        scCommand.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
        scCommand.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
        scCommand.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
        scCommand.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
        scCommand.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
        scCommand.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
        If Not blnBufferIsSent.HasValue Then
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
        End If
        If Not dtBufferSentDateTime.HasValue Then
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
        End If
        scCommand.ExecuteNonQuery()
      End Using

    Catch ex As ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbhBuffer.Insert: Error inserting record to table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Sub

#End Region

#Region "Update"

  ''' <summary>
  ''' Overwrites every data column of the row whose BufferID matches, on a private connection. Each
  ''' argument is written, so passing Nothing for a nullable field clears that column to NULL. To
  ''' change only the sent flag and time, use the ParamArray overload instead, or first re-supply
  ''' the current values.
  ''' </summary>
  Friend Shared Overloads Sub Update( _
  guidBufferID As Guid, _
    strBufferBatch As String, _
    strBufferRFID As String, _
    strBufferReaderName As String, _
    strBufferReaderCode As String, _
    strBufferDirection As String, _
    decBufferLatitude As Decimal, _
    decBufferLongitude As Decimal, _
    dtBufferCreated As Date, _
    blnBufferIsSent As Boolean?, _
    dtBufferSentDateTime As Date? _
    )

    Try
      ' BufferID appears only in WHERE, so this statement never changes the key. If no row
      ' matches, nothing changes and no error is raised.
      Dim strSQL As String = "UPDATE [hBuffer] SET [BufferBatch] = @BufferBatch, [BufferRFID] = @BufferRFID, [BufferReaderName] = @BufferReaderName, [BufferReaderCode] = @BufferReaderCode, [BufferDirection] = @BufferDirection, [BufferLatitude] = @BufferLatitude, [BufferLongitude] = @BufferLongitude, [BufferCreated] = @BufferCreated, [BufferIsSent] = @BufferIsSent, [BufferSentDateTime] = @BufferSentDateTime WHERE [BufferID] = @BufferID"

      Using scConnection As New SqlConnection(g_strConnectionString)
        scConnection.Open()
        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
          scCommand.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
          scCommand.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
          scCommand.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
          scCommand.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
          scCommand.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
          scCommand.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
          scCommand.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
          ' The SQL datetime range limit described for Insert applies here too. An unset
          ' dtBufferCreated fails on execute.
          scCommand.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
          If Not blnBufferIsSent.HasValue Then
            scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
          End If
          If Not dtBufferSentDateTime.HasValue Then
            scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
          End If
          ' The affected-row count is discarded, so updating a missing BufferID looks the same as
          ' a successful update.
          scCommand.ExecuteNonQuery()
        End Using
        scConnection.Close()
      End Using

    Catch ex As ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbhBuffer.Update: Error updating record in table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Sub

  Friend Shared Overloads Sub Update( _
  guidBufferID As Guid, _
    ParamArray aspParams() As SqlParameter)

    Try
      Dim strUpdatedFields As New List(Of String)
      For Each spParameter As SqlParameter In aspParams
        ' Each name serves as both the placeholder and the source of the column name, so it must
        ' begin with '@'. The exception raised here is caught by the general handler below and
        ' wrapped again with the Update prefix.
        If Not spParameter.ParameterName.StartsWith("@") Then
          Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
        End If
        ' TrimStart removes the leading '@' characters to form the bracketed column name, and the
        ' untrimmed name is kept as the placeholder on the right-hand side.
        strUpdatedFields.Add("[" & spParameter.ParameterName.TrimStart("@"c) & "] = " & spParameter.ParameterName)
      Next

      ' Fragments are joined with commas in the order the parameters were given. With no
      ' parameters, the SET list is empty and the statement fails on the server, surfacing as the
      ' wrapped ApplicationException.
      Dim strSQL As String = "UPDATE [hBuffer] SET " & String.Join(", ", strUpdatedFields.ToArray()) & " WHERE [BufferID] = @BufferID"

      Using scConnection As New SqlConnection(g_strConnectionString)
        scConnection.Open()
        Using scCommand As New SqlCommand(strSQL, scConnection)
          ' The key parameter is added here rather than taken from the caller, which is what makes
          ' the WHERE placeholder always bound.
          scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
          ' The caller's own SqlParameter objects are attached, so their declared types and
          ' values, including DBNull, are sent exactly as given.
          scCommand.Parameters.AddRange(aspParams)
          scCommand.ExecuteNonQuery()
        End Using
        scConnection.Close()
      End Using

    Catch ex As ThreadAbortException
      Throw
    Catch ex As Exception
      ' Both the name check above and any SQL error end up here with the same Update prefix.
      Throw New ApplicationException("clsDbhBuffer.Update: Error updating record in table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Sub

#End Region

#Region "Update scConnection"

  ''' <summary>
  ''' Overwrites every data column of the matching row on the caller's connection. The connection
  ''' must already be open, it is left open, and the same pending-transaction rule as the
  ''' connection-based Insert applies.
  ''' </summary>
  Friend Shared Overloads Sub Update( _
    scConnection As SqlConnection, _
  guidBufferID As Guid, _
    strBufferBatch As String, _
    strBufferRFID As String, _
    strBufferReaderName As String, _
    strBufferReaderCode As String, _
    strBufferDirection As String, _
    decBufferLatitude As Decimal, _
    decBufferLongitude As Decimal, _
    dtBufferCreated As Date, _
    blnBufferIsSent As Boolean?, _
    dtBufferSentDateTime As Date? _
    )

    Try
      ' This is the same full-column statement as the private-connection Update. Nothing-valued
      ' nullable arguments clear their columns here too.
      Dim strSQL As String = "UPDATE [hBuffer] SET [BufferBatch] = @BufferBatch, [BufferRFID] = @BufferRFID, [BufferReaderName] = @BufferReaderName, [BufferReaderCode] = @BufferReaderCode, [BufferDirection] = @BufferDirection, [BufferLatitude] = @BufferLatitude, [BufferLongitude] = @BufferLongitude, [BufferCreated] = @BufferCreated, [BufferIsSent] = @BufferIsSent, [BufferSentDateTime] = @BufferSentDateTime WHERE [BufferID] = @BufferID"

      ' Only the command is created and disposed. The caller's connection is neither opened nor
      ' closed.
      Using scCommand As New SqlCommand(strSQL, scConnection)
        scCommand.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
        scCommand.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
        scCommand.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
        scCommand.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
        scCommand.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
        scCommand.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
        scCommand.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
        scCommand.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
        scCommand.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
        If Not blnBufferIsSent.HasValue Then
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
        End If
        If Not dtBufferSentDateTime.HasValue Then
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
        End If
        ' As elsewhere, zero matched rows is not reported.
        scCommand.ExecuteNonQuery()
      End Using

    Catch ex As ThreadAbortException
      Throw
    Catch ex As Exception
      ' The message prefix matches the other Update overloads, so callers cannot tell from the
      ' text which form failed. The stack in InnerException shows it.
      Throw New ApplicationException("clsDbhBuffer.Update: Error updating record in table ""hBuffer"": " & ex.Message, ex)
    End Try

  End Sub

#End Region

End Class
