' Writes rows of the hDevice table in SQL Server through parameterized commands: six Insert
' overloads add a complete row, and two Update overloads change the row whose DeviceID matches.
' The Insert overloads vary on two axes. The first is who owns the connection: the method opens
' its own from g_strConnectionString, or it uses one the caller passes, optionally with a
' SqlTransaction. The second is who supplies the key: a Function makes it with Guid.NewGuid and
' returns it, while a Sub takes it from the caller. No state is kept between calls, and each call
' builds and disposes its own SqlCommand. Every method rethrows ThreadAbortException unchanged and
' wraps any other failure in an ApplicationException that names the method and table and keeps the
' original as InnerException.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhDevice
#Region "Insert"
    ''' <summary>
    ''' Inserts one row on a connection it opens and closes itself. The DeviceID is created here and
    ''' returned only after ExecuteNonQuery succeeds, so a caller never gets a key for a row that
    ''' was not written.
    ''' </summary>
    Friend Shared Function Insert( _
      ByVal strDeviceName As String, _
      ByVal strDeviceIPAddress As String, _
      ByVal intDeviceCode As Integer, _
      ByVal strDeviceMACAddress As String, _
      ByVal strDeviceUserName As String, _
      ByVal strDevicePassword As String, _
      ByVal strDeviceLocation As String, _
      ByVal strDeviceIsIn As String, _
      ByVal dtDeviceCreated As Date, _
      ByVal blnDeviceIsActive As Boolean, _
      ByVal blnDeviceIsNew As Boolean, _
      ByVal intDevicePEPortEntry As Integer, _
      ByVal intDevicePEPortExit As Integer) As Guid

        ' Everything from building the SQL to running it sits in one Try, so connection, command
        ' and server errors all leave through the same two Catch blocks below.
        Try
            ' Prepare a query to insert a new record.
            Dim strInsert As String = _
              "INSERT INTO [hDevice] " & _
                "([DeviceID], [DeviceName], [DeviceIPAddress], " & _
                "[DeviceCode], [DeviceMACAddress], [DeviceUserName], " & _
                "[DevicePassword], [DeviceLocation], [DeviceIsIn], " & _
                "[DeviceCreated], [DeviceIsActive], [DeviceIsNew], " & _
                "[DevicePEPortEntry], " & _
                "[DevicePEPortExit]) " & _
              "VALUES (@DeviceID, @DeviceName, @DeviceIPAddress, " & _
                "@DeviceCode, @DeviceMACAddress, @DeviceUserName, " & _
                "@DevicePassword, @DeviceLocation, @DeviceIsIn, " & _
                "@DeviceCreated, @DeviceIsActive, @DeviceIsNew, " & _
                "@DevicePEPortEntry, " & _
                "@DevicePEPortExit)"

            ' Create a new unique DeviceID.
            Dim guidDeviceID As Guid = Guid.NewGuid()
            ' Perform the insert.
            Using scConnection As New SqlConnection(g_strConnectionString)
                ' If Open fails, for example because the server is unreachable, nothing is
                ' inserted and no Guid is returned. The failure reaches the caller wrapped by the
                ' general Catch.
                scConnection.Open()
                ' SqlClient binds the parameters added below by name, not by position. Each name
                ' must match a placeholder in strInsert exactly, and the order of the Add calls
                ' does not matter.
                Using scCommand As New SqlCommand(strInsert, _
                  scConnection)
                    ' The generated key is sent as a typed uniqueidentifier, so the server stores
                    ' it without any string conversion.
                    scCommand.Parameters.Add( _
                      "@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
                    ' NVarChar parameters are added without a size, so SqlClient sizes each one
                    ' from its value. A string passed as Nothing is not turned into DBNull.Value,
                    ' so the command fails with the parameter reported as not supplied.
                    scCommand.Parameters.Add( _
                      "@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
                    scCommand.Parameters.Add( _
                      "@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
                    scCommand.Parameters.Add( _
                      "@DeviceCode", SqlDbType.Int).Value = intDeviceCode
                    scCommand.Parameters.Add( _
                      "@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
                    scCommand.Parameters.Add( _
                      "@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
                    ' The password is passed through exactly as the caller gives it, so whatever
                    ' form it arrives in is what DevicePassword holds.
                    scCommand.Parameters.Add( _
                      "@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
                    scCommand.Parameters.Add( _
                      "@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
                    ' DeviceIsIn travels as text, not as a Boolean, so any string the caller uses
                    ' is stored unchanged.
                    scCommand.Parameters.Add( _
                      "@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
                    ' SqlDbType.DateTime only holds dates from the year 1753 onward. An unset Date
                    ' (Date.MinValue, year 1) therefore fails when the command runs instead of
                    ' being stored.
                    scCommand.Parameters.Add( _
                      "@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
                    ' Bit stores True as 1 and False as 0.
                    scCommand.Parameters.Add( _
                      "@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
                    scCommand.Parameters.Add( _
                      "@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
                    ' No range check is made on either port number, so any Integer, negative
                    ' values included, is sent to the server.
                    scCommand.Parameters.Add( _
                      "@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
                    scCommand.Parameters.Add( _
                      "@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit
                    ' The affected-row count that ExecuteNonQuery returns is discarded. Success is
                    ' judged only by the absence of an exception.
                    scCommand.ExecuteNonQuery()
                End Using

                ' On the normal path, closing here releases the connection before the Guid is
                ' returned. If anything above throws, the Using block's Dispose closes it instead.
                scConnection.Close()
            End Using

            ' This line is reached only when the insert did not throw, so the Guid returned is the
            ' key of the row just stored.
            Return guidDeviceID

        Catch ex As Threading.ThreadAbortException
            ' ThreadAbortException gets its own Catch ahead of the general one, so an aborting
            ' thread is not reported as a database error. Throw rethrows it with its original
            ' stack trace.
            Throw

        Catch ex As Exception
            ' The wrapper message starts with the method and table name and then appends the
            ' original message. A server error therefore reads 'clsDbhDevice.Insert: Error
            ' inserting record to table "hDevice": ' followed by the server's text, and ex stays
            ' available as InnerException.
            Throw New ApplicationException( _
              "clsDbhDevice.Insert: Error inserting record to table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Function

    ' This procedure accepts a value for every single column in hDevice.
    ' Note that it does not declare a return value for the new record's
    ' DeviceID, because the DeviceID value mustn't change once
    ' set, so we let the calling code send it in rather than giving the
    ' caller a method to alter it.
    Friend Shared Sub Insert( _
      ByVal guidDeviceID As Guid, _
      ByVal strDeviceName As String, _
      ByVal strDeviceIPAddress As String, _
      ByVal intDeviceCode As Integer, _
      ByVal strDeviceMACAddress As String, _
      ByVal strDeviceUserName As String, _
      ByVal strDevicePassword As String, _
      ByVal strDeviceLocation As String, _
      ByVal strDeviceIsIn As String, _
      ByVal dtDeviceCreated As Date, _
      ByVal blnDeviceIsActive As Boolean, _
      ByVal blnDeviceIsNew As Boolean, _
      ByVal intDevicePEPortEntry As Integer, _
      ByVal intDevicePEPortExit As Integer)

        ' Follows the same steps as the first overload, except that no key is generated: the
        ' caller's guidDeviceID is written as DeviceID and nothing is returned. The method makes
        ' no check that the value is unused before inserting.
        Try
            ' Prepare a query to insert a new record.
            Dim strInsert As String = _
              "INSERT INTO [hDevice] " & _
                "([DeviceID], [DeviceName], [DeviceIPAddress], " & _
                "[DeviceCode], [DeviceMACAddress], [DeviceUserName], " & _
                "[DevicePassword], [DeviceLocation], [DeviceIsIn], " & _
                "[DeviceCreated], [DeviceIsActive], [DeviceIsNew], " & _
                "[DevicePEPortEntry], " & _
                "[DevicePEPortExit]) " & _
              "VALUES (@DeviceID, @DeviceName, @DeviceIPAddress, " & _
                "@DeviceCode, @DeviceMACAddress, @DeviceUserName, " & _
                "@DevicePassword, @DeviceLocation, @DeviceIsIn, " & _
                "@DeviceCreated, @DeviceIsActive, @DeviceIsNew, " & _
                "@DevicePEPortEntry, " & _
                "@DevicePEPortExit)"

            ' Perform the insert.
            Using scConnection As New SqlConnection(g_strConnectionString)
                ' This overload opens and closes its own connection, so it cannot take part in a
                ' caller's transaction. The overloads that accept a connection and SqlTransaction
                ' cover that case.
                scConnection.Open()
                Using scCommand As New SqlCommand(strInsert, _
                  scConnection)
                    ' The caller's key fills the same @DeviceID placeholder that the generated key
                    ' fills in the first overload.
                    scCommand.Parameters.Add( _
                      "@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
                    scCommand.Parameters.Add( _
                      "@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
                    scCommand.Parameters.Add( _
                      "@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
                    scCommand.Parameters.Add( _
                      "@DeviceCode", SqlDbType.Int).Value = intDeviceCode
                    scCommand.Parameters.Add( _
                      "@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
                    scCommand.Parameters.Add( _
                      "@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
                    scCommand.Parameters.Add( _
                      "@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
                    scCommand.Parameters.Add( _
                      "@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
                    scCommand.Parameters.Add( _
                      "@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
                    scCommand.Parameters.Add( _
                      "@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
                    scCommand.Parameters.Add( _
                      "@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
                    scCommand.Parameters.Add( _
                      "@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
                    scCommand.Parameters.Add( _
                      "@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
                    scCommand.Parameters.Add( _
                      "@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit
                    ' A single INSERT either writes the whole row or nothing. If the server
                    ' rejects it, no partial row remains, and the error is wrapped below.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Closing happens only on success; after an exception, the enclosing Using
                ' disposes the connection.
                scConnection.Close()
            End Using

        Catch ex As Threading.ThreadAbortException
            ' Rethrown unchanged for the same reason as in the first overload.
            Throw

        Catch ex As Exception
            ' This overload uses the same message prefix as the other Insert overloads, so the
            ' text alone does not show which overload failed.
            Throw New ApplicationException( _
              "clsDbhDevice.Insert: Error inserting record to table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Inserts through a connection the caller owns. The method neither opens nor closes it, so the
    ''' connection must already be open (a closed one makes ExecuteNonQuery throw
    ''' InvalidOperationException, which arrives wrapped), and it stays open afterwards for further
    ''' work. If a local transaction is pending on that connection, SqlClient refuses a command
    ''' without one, so such callers need the overload that takes the SqlTransaction.
    ''' </summary>
    Friend Shared Function Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal strDeviceName As String, _
        ByVal strDeviceIPAddress As String, _
        ByVal intDeviceCode As Integer, _
        ByVal strDeviceMACAddress As String, _
        ByVal strDeviceUserName As String, _
        ByVal strDevicePassword As String, _
        ByVal strDeviceLocation As String, _
        ByVal strDeviceIsIn As String, _
        ByVal dtDeviceCreated As Date, _
        ByVal blnDeviceIsActive As Boolean, _
        ByVal blnDeviceIsNew As Boolean, _
        ByVal intDevicePEPortEntry As Integer, _
        ByVal intDevicePEPortExit As Integer) As Guid

        ' This method disposes only the command it creates; the connection's lifetime stays
        ' entirely with the caller.
        Try
            ' Prepare a query to insert a new record.
            Dim strInsert As String = _
              "INSERT INTO [hDevice] " & _
                "([DeviceID], [DeviceName], [DeviceIPAddress], " & _
                "[DeviceCode], [DeviceMACAddress], [DeviceUserName], " & _
                "[DevicePassword], [DeviceLocation], [DeviceIsIn], " & _
                "[DeviceCreated], [DeviceIsActive], [DeviceIsNew], " & _
                "[DevicePEPortEntry], " & _
                "[DevicePEPortExit]) " & _
              "VALUES (@DeviceID, @DeviceName, @DeviceIPAddress, " & _
                "@DeviceCode, @DeviceMACAddress, @DeviceUserName, " & _
                "@DevicePassword, @DeviceLocation, @DeviceIsIn, " & _
                "@DeviceCreated, @DeviceIsActive, @DeviceIsNew, " & _
                "@DevicePEPortEntry, " & _
                "@DevicePEPortExit)"

            ' Create a new unique DeviceID.
            Dim guidDeviceID As Guid = Guid.NewGuid()
            ' Perform the insert.
            Using scCommand As New SqlCommand(strInsert, _
                      scConnection)
                scCommand.Parameters.Add( _
                  "@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
                scCommand.Parameters.Add( _
                  "@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
                scCommand.Parameters.Add( _
                  "@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
                scCommand.Parameters.Add( _
                  "@DeviceCode", SqlDbType.Int).Value = intDeviceCode
                scCommand.Parameters.Add( _
                  "@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
                scCommand.Parameters.Add( _
                  "@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
                scCommand.Parameters.Add( _
                  "@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
                scCommand.Parameters.Add( _
                  "@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
                scCommand.Parameters.Add( _
                  "@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
                scCommand.Parameters.Add( _
                  "@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
                scCommand.Parameters.Add( _
                  "@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
                scCommand.Parameters.Add( _
                  "@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
                scCommand.Parameters.Add( _
                  "@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
                scCommand.Parameters.Add( _
                  "@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit
                ' If this throws, the connection is left as it was, still open and owned by the
                ' caller.
                scCommand.ExecuteNonQuery()
            End Using

            ' The returned Guid is the caller's only handle on the new row, because this overload
            ' creates the key internally.
            Return guidDeviceID

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            ' The caller's connection is not closed or reset here, so the caller can keep using it
            ' after catching the ApplicationException.
            Throw New ApplicationException( _
              "clsDbhDevice.Insert: Error inserting record to table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Function

    ' This procedure accepts a value for every single column in hDevice.
    ' Note that it does not declare a return value for the new record's
    ' DeviceID, because the DeviceID value mustn't change once
    ' set, so we let the calling code send it in rather than giving the
    ' caller a method to alter it.
    Friend Shared Sub Insert( _
      ByVal scConnection As SqlConnection, _
      ByVal guidDeviceID As Guid, _
      ByVal strDeviceName As String, _
      ByVal strDeviceIPAddress As String, _
      ByVal intDeviceCode As Integer, _
      ByVal strDeviceMACAddress As String, _
      ByVal strDeviceUserName As String, _
      ByVal strDevicePassword As String, _
      ByVal strDeviceLocation As String, _
      ByVal strDeviceIsIn As String, _
      ByVal dtDeviceCreated As Date, _
      ByVal blnDeviceIsActive As Boolean, _
      ByVal blnDeviceIsNew As Boolean, _
      ByVal intDevicePEPortEntry As Integer, _
      ByVal intDevicePEPortExit As Integer)

        ' Combines a caller-owned connection with a caller-chosen key. The connection must already
        ' be open and must have no pending local transaction, and nothing is returned.
        Try
            ' Prepare a query to insert a new record.
            Dim strInsert As String = _
              "INSERT INTO [hDevice] " & _
                "([DeviceID], [DeviceName], [DeviceIPAddress], " & _
                "[DeviceCode], [DeviceMACAddress], [DeviceUserName], " & _
                "[DevicePassword], [DeviceLocation], [DeviceIsIn], " & _
                "[DeviceCreated], [DeviceIsActive], [DeviceIsNew], " & _
                "[DevicePEPortEntry], " & _
                "[DevicePEPortExit]) " & _
              "VALUES (@DeviceID, @DeviceName, @DeviceIPAddress, " & _
                "@DeviceCode, @DeviceMACAddress, @DeviceUserName, " & _
                "@DevicePassword, @DeviceLocation, @DeviceIsIn, " & _
                "@DeviceCreated, @DeviceIsActive, @DeviceIsNew, " & _
                "@DevicePEPortEntry, " & _
                "@DevicePEPortExit)"

            ' Perform the insert.
            Using scCommand As New SqlCommand(strInsert, _
                  scConnection)
                scCommand.Parameters.Add( _
                  "@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
                scCommand.Parameters.Add( _
                  "@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
                scCommand.Parameters.Add( _
                  "@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
                scCommand.Parameters.Add( _
                  "@DeviceCode", SqlDbType.Int).Value = intDeviceCode
                scCommand.Parameters.Add( _
                  "@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
                scCommand.Parameters.Add( _
                  "@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
                scCommand.Parameters.Add( _
                  "@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
                scCommand.Parameters.Add( _
                  "@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
                scCommand.Parameters.Add( _
                  "@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
                scCommand.Parameters.Add( _
                  "@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
                scCommand.Parameters.Add( _
                  "@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
                scCommand.Parameters.Add( _
                  "@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
                scCommand.Parameters.Add( _
                  "@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
                scCommand.Parameters.Add( _
                  "@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit
                ' Nothing is committed or closed afterwards; the row is written under whatever the
                ' connection's current state allows.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            ' The wrapped error leaves the caller's connection open and unchanged.
            Throw New ApplicationException( _
              "clsDbhDevice.Insert: Error inserting record to table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Enlists the insert in the caller's SqlTransaction, so the row becomes permanent only when
    ''' the caller commits and is removed on rollback. The transaction must have been started on
    ''' scConnection; SqlClient rejects a command whose transaction belongs to another connection or
    ''' has already completed.
    ''' </summary>
    Friend Shared Function Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strDeviceName As String, _
        ByVal strDeviceIPAddress As String, _
        ByVal intDeviceCode As Integer, _
        ByVal strDeviceMACAddress As String, _
        ByVal strDeviceUserName As String, _
        ByVal strDevicePassword As String, _
        ByVal strDeviceLocation As String, _
        ByVal strDeviceIsIn As String, _
        ByVal dtDeviceCreated As Date, _
        ByVal blnDeviceIsActive As Boolean, _
        ByVal blnDeviceIsNew As Boolean, _
        ByVal intDevicePEPortEntry As Integer, _
        ByVal intDevicePEPortExit As Integer) As Guid

        Try
            ' Prepare a query to insert a new record.
            Dim strInsert As String = _
              "INSERT INTO [hDevice] " & _
                "([DeviceID], [DeviceName], [DeviceIPAddress], " & _
                "[DeviceCode], [DeviceMACAddress], [DeviceUserName], " & _
                "[DevicePassword], [DeviceLocation], [DeviceIsIn], " & _
                "[DeviceCreated], [DeviceIsActive], [DeviceIsNew], " & _
                "[DevicePEPortEntry], " & _
                "[DevicePEPortExit]) " & _
              "VALUES (@DeviceID, @DeviceName, @DeviceIPAddress, " & _
                "@DeviceCode, @DeviceMACAddress, @DeviceUserName, " & _
                "@DevicePassword, @DeviceLocation, @DeviceIsIn, " & _
                "@DeviceCreated, @DeviceIsActive, @DeviceIsNew, " & _
                "@DevicePEPortEntry, " & _
                "@DevicePEPortExit)"

            ' Create a new unique DeviceID.
            Dim guidDeviceID As Guid = Guid.NewGuid()
            ' Perform the insert.
            Using scCommand As New SqlCommand(strInsert, _
                  scConnection, stTransaction)
                ' The parameter set is identical to the non-transactional overloads; only the
                ' command's transaction differs.
                scCommand.Parameters.Add( _
                  "@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
                scCommand.Parameters.Add( _
                  "@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
                scCommand.Parameters.Add( _
                  "@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
                scCommand.Parameters.Add( _
                  "@DeviceCode", SqlDbType.Int).Value = intDeviceCode
                scCommand.Parameters.Add( _
                  "@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
                scCommand.Parameters.Add( _
                  "@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
                scCommand.Parameters.Add( _
                  "@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
                scCommand.Parameters.Add( _
                  "@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
                scCommand.Parameters.Add( _
                  "@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
                scCommand.Parameters.Add( _
                  "@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
                scCommand.Parameters.Add( _
                  "@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
                scCommand.Parameters.Add( _
                  "@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
                scCommand.Parameters.Add( _
                  "@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
                scCommand.Parameters.Add( _
                  "@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit
                ' On failure the exception is wrapped, but the transaction is neither rolled back
                ' nor committed here. That decision stays with the caller that began it.
                scCommand.ExecuteNonQuery()
            End Using

            ' The Guid is returned before any commit, so a caller that later rolls back holds a
            ' key for a row that no longer exists.
            Return guidDeviceID

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            ' The caller's transaction is still pending when this ApplicationException reaches it.
            Throw New ApplicationException( _
              "clsDbhDevice.Insert: Error inserting record to table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Function

    ' This procedure accepts a value for every single column in hDevice.
    ' Note that it does not declare a return value for the new record's
    ' DeviceID, because the DeviceID value mustn't change once
    ' set, so we let the calling code send it in rather than giving the
    ' caller a method to alter it.
    Friend Shared Sub Insert( _
      ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
      ByVal guidDeviceID As Guid, _
      ByVal strDeviceName As String, _
      ByVal strDeviceIPAddress As String, _
      ByVal intDeviceCode As Integer, _
      ByVal strDeviceMACAddress As String, _
      ByVal strDeviceUserName As String, _
      ByVal strDevicePassword As String, _
      ByVal strDeviceLocation As String, _
      ByVal strDeviceIsIn As String, _
      ByVal dtDeviceCreated As Date, _
      ByVal blnDeviceIsActive As Boolean, _
      ByVal blnDeviceIsNew As Boolean, _
      ByVal intDevicePEPortEntry As Integer, _
      ByVal intDevicePEPortExit As Integer)

        ' Transactional insert with a caller-chosen key. Because the caller knows the key before
        ' the insert runs, it can write other rows that use the same key inside the same
        ' transaction, and commit or roll back all of them together.
        Try
            ' Prepare a query to insert a new record.
            Dim strInsert As String = _
              "INSERT INTO [hDevice] " & _
                "([DeviceID], [DeviceName], [DeviceIPAddress], " & _
                "[DeviceCode], [DeviceMACAddress], [DeviceUserName], " & _
                "[DevicePassword], [DeviceLocation], [DeviceIsIn], " & _
                "[DeviceCreated], [DeviceIsActive], [DeviceIsNew], " & _
                "[DevicePEPortEntry], " & _
                "[DevicePEPortExit]) " & _
              "VALUES (@DeviceID, @DeviceName, @DeviceIPAddress, " & _
                "@DeviceCode, @DeviceMACAddress, @DeviceUserName, " & _
                "@DevicePassword, @DeviceLocation, @DeviceIsIn, " & _
                "@DeviceCreated, @DeviceIsActive, @DeviceIsNew, " & _
                "@DevicePEPortEntry, " & _
                "@DevicePEPortExit)"

            ' Perform the insert.
            Using scCommand As New SqlCommand(strInsert, _
                  scConnection, stTransaction)
                scCommand.Parameters.Add( _
                  "@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
                scCommand.Parameters.Add( _
                  "@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
                scCommand.Parameters.Add( _
                  "@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
                scCommand.Parameters.Add( _
                  "@DeviceCode", SqlDbType.Int).Value = intDeviceCode
                scCommand.Parameters.Add( _
                  "@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
                scCommand.Parameters.Add( _
                  "@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
                scCommand.Parameters.Add( _
                  "@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
                scCommand.Parameters.Add( _
                  "@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
                scCommand.Parameters.Add( _
                  "@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
                scCommand.Parameters.Add( _
                  "@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
                scCommand.Parameters.Add( _
                  "@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
                scCommand.Parameters.Add( _
                  "@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
                scCommand.Parameters.Add( _
                  "@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
                scCommand.Parameters.Add( _
                  "@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit
                ' The row stays uncommitted until the caller commits the transaction on
                ' scConnection.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            ' As in the other transactional overload, a failure does not end the caller's
            ' transaction.
            Throw New ApplicationException( _
              "clsDbhDevice.Insert: Error inserting record to table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Sub
#End Region

#Region "Update"
    ' This procedure accepts a value for every single column in hDevice.
    Friend Shared Sub Update( _
      ByVal guidDeviceID As Guid, _
      ByVal strDeviceName As String, _
      ByVal strDeviceIPAddress As String, _
      ByVal intDeviceCode As Integer, _
      ByVal strDeviceMACAddress As String, _
      ByVal strDeviceUserName As String, _
      ByVal strDevicePassword As String, _
      ByVal strDeviceLocation As String, _
      ByVal strDeviceIsIn As String, _
      ByVal dtDeviceCreated As Date, _
      ByVal blnDeviceIsActive As Boolean, _
      ByVal blnDeviceIsNew As Boolean, _
      ByVal intDevicePEPortEntry As Integer, _
      ByVal intDevicePEPortExit As Integer)

        ' Overwrites every column except DeviceID in the row whose DeviceID equals guidDeviceID. A
        ' caller changing one field must still pass the current values of all the others, or those
        ' values are replaced. If no row matches, the UPDATE affects zero rows and the call
        ' returns normally.
        Try
            ' Prepare a query to update a record.
            Dim strUpdate As String = _
                        "UPDATE [hDevice] SET " & _
                          "[DeviceName] = @DeviceName, " & _
                          "[DeviceIPAddress] = @DeviceIPAddress, " & _
                          "[DeviceCode] = @DeviceCode, " & _
                          "[DeviceMACAddress] = @DeviceMACAddress, " & _
                          "[DeviceUserName] = @DeviceUserName, " & _
                          "[DevicePassword] = @DevicePassword, " & _
                          "[DeviceLocation] = @DeviceLocation, " & _
                          "[DeviceIsIn] = @DeviceIsIn, " & _
                          "[DeviceCreated] = @DeviceCreated, " & _
                          "[DeviceIsActive] = @DeviceIsActive, " & _
                          "[DeviceIsNew] = @DeviceIsNew, " & _
                          "[DevicePEPortEntry] = @DevicePEPortEntry, " & _
                          "[DevicePEPortExit] = @DevicePEPortExit " & _
                        "WHERE [DeviceID] = @DeviceID"

            ' Perform the update.
            Using scConnection As New SqlConnection(g_strConnectionString)
                ' This connection is opened and closed within the call, so the update cannot join
                ' an outside transaction.
                scConnection.Open()
                Using scCommand As New SqlCommand(strUpdate, _
                  scConnection)
                    ' @DeviceID appears only in the WHERE clause, never in the SET list, so this
                    ' method cannot change a row's key.
                    scCommand.Parameters.Add( _
                      "@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
                    scCommand.Parameters.Add( _
                      "@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
                    scCommand.Parameters.Add( _
                      "@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
                    scCommand.Parameters.Add( _
                      "@DeviceCode", SqlDbType.Int).Value = intDeviceCode
                    scCommand.Parameters.Add( _
                      "@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
                    scCommand.Parameters.Add( _
                      "@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
                    scCommand.Parameters.Add( _
                      "@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
                    scCommand.Parameters.Add( _
                      "@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
                    scCommand.Parameters.Add( _
                      "@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
                    ' DeviceCreated is rewritten as well, so the stored creation date must be
                    ' passed back to keep it. The same lower bound of year 1753 on the DateTime
                    ' type applies.
                    scCommand.Parameters.Add( _
                      "@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
                    scCommand.Parameters.Add( _
                      "@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
                    scCommand.Parameters.Add( _
                      "@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
                    scCommand.Parameters.Add( _
                      "@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
                    scCommand.Parameters.Add( _
                      "@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit
                    ' The row count is ignored, so zero matched rows and one updated row look the
                    ' same to the caller.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Closing happens only on the success path; Dispose handles the exception path.
                scConnection.Close()
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            ' The prefix says Update rather than Insert, and it is shared by both Update
            ' overloads.
            Throw New ApplicationException( _
              "clsDbhDevice.Update: Error updating record in table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Sub

    Friend Shared Sub Update( _
      ByVal guidDeviceID As Guid, _
      ByVal ParamArray aspParams() As SqlParameter)
        ' This is an alternative form of the Update method, using variable #parameters.

        Dim strQuery As String
        ' Load up a list of the param names.
        Dim lstNames As New List(Of String)

        ' The name check and the SQL building sit inside the Try, so the check's own
        ' ApplicationException is caught by the general Catch and wrapped again. A parameter named
        ' DeviceName therefore surfaces as 'clsDbhDevice.Update: Error updating record in table
        ' "hDevice": Parameter name missing leading '@'. Parameter: DeviceName'.
        Try
            ' Each parameter yields one SET item, in the order given. An empty ParamArray leaves
            ' lstNames empty and the SET list blank, so the server rejects the statement and the
            ' error arrives wrapped as an ApplicationException.
            For Each spParam As SqlParameter In aspParams
                ' Check that the parameter name starts with @.
                If Not spParam.ParameterName.StartsWith("@") Then
                    ' This check runs before any connection is opened, so a badly named parameter
                    ' costs no database round trip.
                    Throw New ApplicationException( _
                      "Parameter name missing leading '@'. Parameter: " & _
                        spParam.ParameterName)
                End If

                ' TrimStart removes every leading '@', and the result is wrapped in brackets, so
                ' @DeviceLocation becomes "[DeviceLocation] = @DeviceLocation". The parameter name
                ' must therefore match a column name exactly. Naming the same column twice puts it
                ' in the SET list twice, which SQL Server rejects.
                lstNames.Add("[" & _
                  spParam.ParameterName.TrimStart(New Char() {"@"c}) & _
                  "] = " & spParam.ParameterName)

            Next spParam

            ' Prepare a query to update a record.
            strQuery = "UPDATE [hDevice] SET " & _
              String.Join(", ", lstNames.ToArray()) & _
              " WHERE [DeviceID] = @DeviceID"

            ' Perform the update.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Only column names are written into the command text. The values still travel as
                ' bound parameters.
                Using scCommand As New SqlCommand(strQuery, _
                  scConnection)
                    ' Added separately from aspParams because it feeds only the WHERE clause and
                    ' is not one of the columns being set.
                    scCommand.Parameters.Add( _
                      "@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID

                    ' I use the AddRange method because if I didn't, then
                    ' I have to spell out every single parameter as I add it
                    ' to the command (which presents the problem that if I
                    ' add a new column to the table, I immediately break the
                    ' callers to this method).
                    ' I give the caller the flexibility to choose when
                    ' calling this form of the Update method, so I allow
                    ' them to specify exactly which columns should be
                    ' updated just by changing which params I recieve in
                    ' aspParams().
                    scCommand.Parameters.AddRange(aspParams)

                    ' The same rules as the full Update apply: zero matched rows is not an error,
                    ' and a caller parameter whose Value is Nothing is reported as not supplied.
                    ' DBNull.Value is what sets a column to NULL.
                    scCommand.ExecuteNonQuery()
                End Using

                ' The connection is closed here on success; if the update throws, the Using
                ' block's Dispose closes it.
                scConnection.Close()
            End Using

        Catch ex As Threading.ThreadAbortException
            ' Rethrown unchanged so that a thread abort is never reported as an update failure.
            Throw

        Catch ex As Exception
            ' This also wraps the '@' check's exception, so the caller sees a single
            ' ApplicationException type for both validation errors and database errors.
            Throw New ApplicationException( _
              "clsDbhDevice.Update: Error updating record in table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Sub

#End Region

End Class
