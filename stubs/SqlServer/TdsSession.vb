' Stand-in for SQL Server: one client connection. It reads TDS requests (PRELOGIN, LOGIN7, SQL
' batch, RPC sp_executesql, transaction manager), runs the SQL on its own SQLite connection and
' answers with TDS tokens built from SQLite's results. Values keep a sortable text form in SQLite:
' datetime 'yyyy-MM-dd HH:mm:ss.fff', uniqueidentifier as 36-character text, bit as 0/1.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Friend Class TdsSession
    Private Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private Shared ReadOnly s_dtBaseDate As New Date(1900, 1, 1)
    Private Shared ReadOnly s_abCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared s_lngLastTransaction As Long

    Private Enum ColumnKind
        Int4
        Int8
        Bit
        Float
        DecimalN
        DateTime
        Guid
        Binary
        Text
    End Enum

    Private ReadOnly m_tcClient As TcpClient
    Private ReadOnly m_nsStream As NetworkStream
    Private ReadOnly m_cnDatabase As SqliteConnection
    Private m_trTransaction As SqliteTransaction
    Private m_lngTransactionID As Long
    Private m_bytPacketID As Byte

    Friend Sub New(ByVal tcClient As TcpClient, ByVal strConnection As String)
        m_tcClient = tcClient
        m_nsStream = tcClient.GetStream()
        ' Each session opens its own connection to one SQLite file, so a writing transaction locks
        ' the whole database until it ends, where SQL Server locks rows or pages.
        m_cnDatabase = New SqliteConnection(strConnection)
    End Sub

    Friend Sub Run()
        Try
            m_cnDatabase.Open()
            Do
                Dim bytType, bytStatus As Byte
                Dim abPayload As Byte() = ReadMessage(bytType, bytStatus)
                If abPayload Is Nothing Then Exit Do
                ' A connection taken again from the client's pool is reset: an open transaction ends.
                If (bytStatus And &H8) <> 0 AndAlso m_trTransaction IsNot Nothing Then EndTransaction(False)
                Select Case bytType
                    Case &H12
                        Send({0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 11, 0, &HC, &H38, 0, 0, 2})
                    Case &H10
                        ' The LOGIN7 payload is never read: no user name, password or database is
                        ' checked, and every login succeeds.
                        Send(LoginReply())
                    Case &H1
                        Send(Execute(Encoding.Unicode.GetString(abPayload, HeadersLength(abPayload), abPayload.Length - HeadersLength(abPayload)), New Dictionary(Of String, Object), False))
                    Case &H3
                        Send(ExecuteRpc(abPayload))
                    Case &HE
                        Send(TransactionReply(abPayload))
                    Case &H6
                        ' An attention is only acknowledged; nothing is cancelled, because each
                        ' request runs to completion before the next message is read.
                        Send(Tokens(Sub(w) WriteDone(w, &HFD, &H20, 0, 0)))
                End Select
            Loop
        Catch ex As IOException
        Finally
            If m_trTransaction IsNot Nothing Then m_trTransaction.Dispose()
            m_cnDatabase.Dispose()
            m_tcClient.Close()
        End Try
    End Sub

#Region " Packets "

    ''' <summary>
    ''' Reads one request, which may span several packets; Nothing when the client has gone.
    ''' </summary>
    Private Function ReadMessage(ByRef bytType As Byte, ByRef bytStatus As Byte) As Byte()
        Dim msPayload As New MemoryStream
        Do
            Dim abHeader(7) As Byte
            If Not ReadExactly(abHeader) Then Return Nothing
            bytType = abHeader(0)
            bytStatus = abHeader(1)
            Dim abBody((abHeader(2) * 256 + abHeader(3)) - 9) As Byte
            If Not ReadExactly(abBody) Then Return Nothing
            msPayload.Write(abBody, 0, abBody.Length)
            If (abHeader(1) And 1) = 1 Then Return msPayload.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal abBuffer As Byte()) As Boolean
        Dim intRead As Integer = 0
        While intRead < abBuffer.Length
            Dim intCount As Integer = m_nsStream.Read(abBuffer, intRead, abBuffer.Length - intRead)
            If intCount = 0 Then Return False
            intRead += intCount
        End While
        Return True
    End Function

    ''' <summary>
    ''' Sends a reply as tabular-result packets of at most 4096 bytes.
    ''' </summary>
    Private Sub Send(ByVal abPayload As Byte())
        Const PacketData As Integer = 4096 - 8
        Dim intOffset As Integer = 0
        Do
            Dim intCount As Integer = Math.Min(PacketData, abPayload.Length - intOffset)
            Dim blnLast As Boolean = intOffset + intCount >= abPayload.Length
            Dim intLength As Integer = intCount + 8
            m_bytPacketID = CByte((m_bytPacketID + 1) Mod 256)
            Dim abPacket(intLength - 1) As Byte
            abPacket(0) = 4
            abPacket(1) = CByte(If(blnLast, 1, 0))
            abPacket(2) = CByte(intLength \ 256)
            abPacket(3) = CByte(intLength Mod 256)
            abPacket(6) = m_bytPacketID
            Array.Copy(abPayload, intOffset, abPacket, 8, intCount)
            m_nsStream.Write(abPacket, 0, intLength)
            intOffset += intCount
            If blnLast Then Exit Do
        Loop
    End Sub

    Private Shared Function Tokens(ByVal actWrite As Action(Of BinaryWriter)) As Byte()
        Using msTokens As New MemoryStream, bwTokens As New BinaryWriter(msTokens)
            actWrite(bwTokens)
            bwTokens.Flush()
            Return msTokens.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Length of ALL_HEADERS, which starts SQL batch, RPC and transaction manager requests.
    ''' </summary>
    Private Shared Function HeadersLength(ByVal abPayload As Byte()) As Integer
        Return BitConverter.ToInt32(abPayload, 0)
    End Function

#End Region

#Region " Login and transactions "

    Private Function LoginReply() As Byte()
        Return Tokens(
            Sub(w)
                WriteEnvChange(w, 1, Encoding.Unicode.GetBytes("WelveRel"), Array.Empty(Of Byte)(), True)
                WriteEnvChange(w, 7, s_abCollation, Array.Empty(Of Byte)(), False)
                Dim abName As Byte() = Encoding.Unicode.GetBytes("SQL Server stand-in")
                w.Write(CByte(&HAD))
                w.Write(CUShort(1 + 4 + 1 + abName.Length + 4))
                w.Write(CByte(1))
                w.Write(New Byte() {&H74, 0, 0, 4})
                w.Write(CByte(abName.Length \ 2))
                w.Write(abName)
                w.Write(New Byte() {11, 0, &HC, &H38})
                WriteDone(w, &HFD, 0, 0, 0)
            End Sub)
    End Function

    ''' <summary>
    ''' ENVCHANGE with new and old values; strings carry their length in characters.
    ''' </summary>
    Private Shared Sub WriteEnvChange(ByVal w As BinaryWriter, ByVal bytType As Byte, ByVal abNew As Byte(), ByVal abOld As Byte(), ByVal blnText As Boolean)
        Dim intDivisor As Integer = If(blnText, 2, 1)
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + abNew.Length + abOld.Length))
        w.Write(bytType)
        w.Write(CByte(abNew.Length \ intDivisor))
        w.Write(abNew)
        w.Write(CByte(abOld.Length \ intDivisor))
        w.Write(abOld)
    End Sub

    Private Function TransactionReply(ByVal abPayload As Byte()) As Byte()
        Dim intRequest As Integer = BitConverter.ToUInt16(abPayload, HeadersLength(abPayload))
        Try
            Dim abDescriptor As Byte() = BitConverter.GetBytes(m_lngTransactionID)
            Select Case intRequest
                Case 5
                    ' The requested isolation level is not read, so every transaction gets
                    ' SQLite's locking, not the level the client chose.
                    m_trTransaction = m_cnDatabase.BeginTransaction()
                    m_lngTransactionID = Threading.Interlocked.Increment(s_lngLastTransaction)
                    Return Tokens(Sub(w)
                                      WriteEnvChange(w, 8, BitConverter.GetBytes(m_lngTransactionID), Array.Empty(Of Byte)(), False)
                                      WriteDone(w, &HFD, 0, 0, 0)
                                  End Sub)
                Case 7, 8
                    EndTransaction(intRequest = 7)
                    Return Tokens(Sub(w)
                                      WriteEnvChange(w, CByte(If(intRequest = 7, 9, 10)), Array.Empty(Of Byte)(), abDescriptor, False)
                                      WriteDone(w, &HFD, 0, 0, 0)
                                  End Sub)
                Case Else
                    Throw New NotSupportedException("Transaction request " & intRequest & " is not supported.")
            End Select
        Catch ex As Exception
            Return Tokens(Sub(w)
                              WriteError(w, ex.Message)
                              WriteDone(w, &HFD, 2, 0, 0)
                          End Sub)
        End Try
    End Function

    Private Sub EndTransaction(ByVal blnCommit As Boolean)
        If m_trTransaction Is Nothing Then Throw New InvalidOperationException("No transaction is open.")
        If blnCommit Then m_trTransaction.Commit() Else m_trTransaction.Rollback()
        m_trTransaction.Dispose()
        m_trTransaction = Nothing
    End Sub

#End Region

#Region " RPC "

    ''' <summary>
    ''' sp_executesql: the statement, the declarations, then the named values.
    ''' </summary>
    Private Function ExecuteRpc(ByVal abPayload As Byte()) As Byte()
        Using brRequest As New BinaryReader(New MemoryStream(abPayload))
            brRequest.BaseStream.Position = HeadersLength(abPayload)
            Dim intNameLength As Integer = brRequest.ReadUInt16()
            Dim strProcedure As String
            If intNameLength = &HFFFF Then
                strProcedure = If(brRequest.ReadUInt16() = 10, "sp_executesql", "")
            Else
                strProcedure = Encoding.Unicode.GetString(brRequest.ReadBytes(intNameLength * 2))
            End If
            brRequest.ReadUInt16()
            Dim lstValues As New List(Of KeyValuePair(Of String, Object))
            While brRequest.BaseStream.Position < abPayload.Length
                Dim strName As String = Encoding.Unicode.GetString(brRequest.ReadBytes(brRequest.ReadByte() * 2))
                ' The status byte is skipped, so output parameters act as inputs and never get a
                ' value back, unlike on SQL Server.
                brRequest.ReadByte()
                lstValues.Add(New KeyValuePair(Of String, Object)(strName, ReadValue(brRequest)))
            End While
            ' Any procedure call other than sp_executesql, such as a stored procedure or
            ' sp_prepare, ends in an error here.
            If Not String.Equals(strProcedure, "sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse lstValues.Count = 0 Then
                Return Tokens(Sub(w)
                                  WriteError(w, "Only sp_executesql is supported, not '" & strProcedure & "'.")
                                  WriteDone(w, &HFE, 2, 0, 0)
                              End Sub)
            End If
            Dim dicParameters As New Dictionary(Of String, Object)
            ' The declarations at index 1 are skipped, so each parameter's type comes only from
            ' its own TYPE_INFO.
            For intIndex As Integer = 2 To lstValues.Count - 1
                dicParameters(lstValues(intIndex).Key) = lstValues(intIndex).Value
            Next
            Return Execute(CStr(lstValues(0).Value), dicParameters, True)
        End Using
    End Function

    ''' <summary>
    ''' Reads a parameter's TYPE_INFO and value, and gives the value in the form kept in SQLite.
    ''' </summary>
    Private Shared Function ReadValue(ByVal br As BinaryReader) As Object
        Dim bytType As Byte = br.ReadByte()
        Select Case bytType
            Case &H26, &H68, &H6D, &H6F, &H24
                br.ReadByte()
                Dim abValue As Byte() = br.ReadBytes(br.ReadByte())
                If abValue.Length = 0 Then Return DBNull.Value
                Select Case bytType
                    Case &H26
                        Select Case abValue.Length
                            Case 1 : Return CLng(abValue(0))
                            Case 2 : Return CLng(BitConverter.ToInt16(abValue, 0))
                            Case 4 : Return CLng(BitConverter.ToInt32(abValue, 0))
                            Case Else : Return BitConverter.ToInt64(abValue, 0)
                        End Select
                    Case &H68
                        Return CLng(If(abValue(0) = 0, 0, 1))
                    Case &H6D
                        Return If(abValue.Length = 4, CDbl(BitConverter.ToSingle(abValue, 0)), BitConverter.ToDouble(abValue, 0))
                    Case &H6F
                        If abValue.Length = 4 Then
                            Return s_dtBaseDate.AddDays(BitConverter.ToUInt16(abValue, 0)).AddMinutes(BitConverter.ToUInt16(abValue, 2)).ToString(DateFormat, CultureInfo.InvariantCulture)
                        End If
                        Dim dtValue As Date = s_dtBaseDate.AddDays(BitConverter.ToInt32(abValue, 0)).AddTicks(CLng(BitConverter.ToUInt32(abValue, 4)) * 100000L \ 3L)
                        Return dtValue.ToString(DateFormat, CultureInfo.InvariantCulture)
                    Case Else
                        Return New Guid(abValue).ToString()
                End Select
            Case &H6A, &H6C
                br.ReadByte()
                br.ReadByte()
                Dim intScale As Integer = br.ReadByte()
                Dim abValue As Byte() = br.ReadBytes(br.ReadByte())
                If abValue.Length = 0 Then Return DBNull.Value
                Dim abMagnitude As Byte() = New Byte(abValue.Length - 1) {}
                Array.Copy(abValue, 1, abMagnitude, 0, abValue.Length - 1)
                Dim decValue As Decimal = CDec(New BigInteger(abMagnitude)) / CDec(Math.Pow(10, intScale))
                ' Decimal parameters reach SQLite as Double, so digits past about 15 significant
                ' ones are lost, where SQL Server keeps the value exact.
                Return CDbl(If(abValue(0) = 1, decValue, -decValue))
            Case &H2A
                Dim intScale As Integer = br.ReadByte()
                Dim abValue As Byte() = br.ReadBytes(br.ReadByte())
                If abValue.Length = 0 Then Return DBNull.Value
                Dim abTime(7) As Byte
                Array.Copy(abValue, abTime, abValue.Length - 3)
                Dim lngDays As Long = abValue(abValue.Length - 3) + abValue(abValue.Length - 2) * 256L + abValue(abValue.Length - 1) * 65536L
                Dim dtValue As Date = New Date(0).AddDays(lngDays).AddTicks(BitConverter.ToInt64(abTime, 0) * CLng(Math.Pow(10, 7 - intScale)))
                Return dtValue.ToString(DateFormat, CultureInfo.InvariantCulture)
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                Dim intMaxLength As Integer = br.ReadUInt16()
                ' The five collation bytes are skipped, so varchar values are always decoded as
                ' Latin-1 rather than by the code page the collation names.
                If bytType <> &HA5 AndAlso bytType <> &HAD Then br.ReadBytes(5)
                Dim abValue As Byte()
                If intMaxLength = &HFFFF Then
                    abValue = ReadPlp(br)
                Else
                    Dim intLength As Integer = br.ReadUInt16()
                    abValue = If(intLength = &HFFFF, Nothing, br.ReadBytes(intLength))
                End If
                If abValue Is Nothing Then Return DBNull.Value
                Select Case bytType
                    Case &HE7, &HEF : Return Encoding.Unicode.GetString(abValue)
                    Case &HA7, &HAF : Return Encoding.Latin1.GetString(abValue)
                    Case Else : Return abValue
                End Select
            Case Else
                Throw New NotSupportedException("Parameter type 0x" & bytType.ToString("X2") & " is not supported.")
        End Select
    End Function

    ''' <summary>
    ''' A partially length-prefixed value: its total length, then chunks up to an empty one.
    ''' </summary>
    Private Shared Function ReadPlp(ByVal br As BinaryReader) As Byte()
        If br.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim msValue As New MemoryStream
        Do
            Dim intChunk As Integer = br.ReadInt32()
            If intChunk = 0 Then Return msValue.ToArray()
            msValue.Write(br.ReadBytes(intChunk), 0, intChunk)
        Loop
    End Function

#End Region

#Region " Statements "

    ''' <summary>
    ''' Rewrites the T-SQL that SQLite does not take: TOP n becomes LIMIT n at the end of its own
    ''' SELECT, also inside a parenthesised subquery.
    ''' </summary>
    Friend Shared Function RewriteTop(ByVal strSQL As String) As String
        Do
            Dim mtTop As Match = Regex.Match(strSQL, "\bTOP\s*\(?\s*(\d+)\s*\)?\s+", RegexOptions.IgnoreCase)
            If Not mtTop.Success Then Return strSQL
            Dim intEnd As Integer = strSQL.Length
            Dim intDepth As Integer = 0
            Dim blnQuoted As Boolean = False
            For intIndex As Integer = mtTop.Index + mtTop.Length To strSQL.Length - 1
                Dim chCurrent As Char = strSQL(intIndex)
                If chCurrent = "'"c Then blnQuoted = Not blnQuoted
                If blnQuoted Then Continue For
                If chCurrent = "("c Then intDepth += 1
                If chCurrent = ")"c Then
                    If intDepth = 0 Then intEnd = intIndex : Exit For
                    intDepth -= 1
                End If
                If chCurrent = ";"c AndAlso intDepth = 0 Then intEnd = intIndex : Exit For
            Next
            strSQL = strSQL.Substring(0, mtTop.Index) & strSQL.Substring(mtTop.Index + mtTop.Length, intEnd - mtTop.Index - mtTop.Length) &
                " LIMIT " & mtTop.Groups(1).Value & strSQL.Substring(intEnd)
        Loop
    End Function

    ''' <summary>
    ''' Runs the SQL on SQLite and answers with its result sets and row counts, or with an ERROR
    ''' token that carries SQLite's message.
    ''' </summary>
    Private Function Execute(ByVal strSQL As String, ByVal dicParameters As Dictionary(Of String, Object), ByVal blnRpc As Boolean) As Byte()
        Try
            Using msTokens As New MemoryStream, w As New BinaryWriter(msTokens)
                Dim intAffected As Integer
                Using cmSQL As SqliteCommand = m_cnDatabase.CreateCommand()
                    ' Apart from TOP, the T-SQL reaches SQLite unchanged, so syntax or functions
                    ' SQLite lacks fail with SQLite's error message instead of running as on SQL
                    ' Server.
                    cmSQL.CommandText = RewriteTop(strSQL)
                    ' The transaction descriptor in the request's headers is not checked; every
                    ' statement joins whatever transaction this session has open.
                    cmSQL.Transaction = m_trTransaction
                    For Each kvParameter In dicParameters
                        cmSQL.Parameters.AddWithValue(kvParameter.Key, kvParameter.Value)
                    Next
                    Using drResult As SqliteDataReader = cmSQL.ExecuteReader()
                        Do
                            If drResult.FieldCount > 0 Then WriteResult(w, drResult, blnRpc)
                        Loop While drResult.NextResult()
                        intAffected = drResult.RecordsAffected
                    End Using
                End Using
                Dim intCommand As Integer = 0
                Select Case strSQL.TrimStart().Split(" "c, "("c)(0).ToUpperInvariant()
                    Case "INSERT" : intCommand = &HC3
                    Case "DELETE" : intCommand = &HC4
                    Case "UPDATE" : intCommand = &HC5
                End Select
                If blnRpc Then
                    If intAffected >= 0 Then WriteDone(w, &HFF, &H11, intCommand, intAffected)
                    WriteDone(w, &HFE, 0, 0, 0)
                Else
                    WriteDone(w, &HFD, If(intAffected >= 0, &H10, 0), intCommand, Math.Max(intAffected, 0))
                End If
                w.Flush()
                Return msTokens.ToArray()
            End Using
        Catch ex As Exception
            Return Tokens(Sub(w)
                              WriteError(w, ex.Message)
                              WriteDone(w, If(blnRpc, &HFE, &HFD), 2, 0, 0)
                          End Sub)
        End Try
    End Function

    ''' <summary>
    ''' One result set: COLMETADATA typed from the columns' declared types, the rows, then DONE.
    ''' </summary>
    Private Shared Sub WriteResult(ByVal w As BinaryWriter, ByVal drResult As SqliteDataReader, ByVal blnRpc As Boolean)
        Dim intColumns As Integer = drResult.FieldCount
        Dim lstRows As New List(Of Object())
        While drResult.Read()
            Dim aoRow(intColumns - 1) As Object
            drResult.GetValues(aoRow)
            lstRows.Add(aoRow)
        End While
        Dim akKinds(intColumns - 1) As ColumnKind
        Dim aintScales(intColumns - 1) As Integer
        w.Write(CByte(&H81))
        w.Write(CUShort(intColumns))
        For intColumn As Integer = 0 To intColumns - 1
            akKinds(intColumn) = KindOf(drResult.GetDataTypeName(intColumn))
            w.Write(0UI)
            w.Write(CUShort(1))
            Select Case akKinds(intColumn)
                Case ColumnKind.Int4 : w.Write(New Byte() {&H26, 4})
                Case ColumnKind.Int8 : w.Write(New Byte() {&H26, 8})
                Case ColumnKind.Bit : w.Write(New Byte() {&H68, 1})
                Case ColumnKind.Float : w.Write(New Byte() {&H6D, 8})
                Case ColumnKind.DateTime : w.Write(New Byte() {&H6F, 8})
                Case ColumnKind.Guid : w.Write(New Byte() {&H24, 16})
                Case ColumnKind.DecimalN
                    ' The scale is the largest that the values need, so none loses a digit.
                    For Each aoRow In lstRows
                        If aoRow(intColumn) IsNot DBNull.Value Then
                            aintScales(intColumn) = Math.Max(aintScales(intColumn), Decimal.GetBits(ToDecimal(aoRow(intColumn)))(3) >> 16 And &HFF)
                        End If
                    Next
                    ' Precision is always 38, and with the scale taken from the rows the same
                    ' column can report different scales between queries, where SQL Server reports
                    ' the declared precision and scale.
                    w.Write(New Byte() {&H6A, 17, 38, CByte(aintScales(intColumn))})
                Case ColumnKind.Binary
                    w.Write(CByte(&HA5))
                    w.Write(CUShort(8000))
                ' Any other declared type, char and varchar included, is reported as nvarchar of
                ' at most 8000 bytes with this one collation, not its own type and length.
                Case Else
                    w.Write(CByte(&HE7))
                    w.Write(CUShort(8000))
                    w.Write(s_abCollation)
            End Select
            Dim strName As String = drResult.GetName(intColumn)
            w.Write(CByte(strName.Length))
            w.Write(Encoding.Unicode.GetBytes(strName))
        Next
        For Each aoRow In lstRows
            w.Write(CByte(&HD1))
            For intColumn As Integer = 0 To intColumns - 1
                WriteColumnValue(w, akKinds(intColumn), aintScales(intColumn), aoRow(intColumn))
            Next
        Next
        WriteDone(w, If(blnRpc, &HFF, &HFD), &H11, &HC1, lstRows.Count)
    End Sub

    Private Shared Function KindOf(ByVal strDeclared As String) As ColumnKind
        Dim strType As String = strDeclared.ToUpperInvariant()
        If strType.Contains("UNIQUEIDENTIFIER") Then Return ColumnKind.Guid
        ' Every type whose name contains DATE, such as date, smalldatetime and datetime2, comes
        ' back as datetime rounded to 1/300 s, unlike SQL Server.
        If strType.Contains("DATE") Then Return ColumnKind.DateTime
        If strType.Contains("DECIMAL") OrElse strType.Contains("NUMERIC") OrElse strType.Contains("MONEY") Then Return ColumnKind.DecimalN
        If strType = "BIT" Then Return ColumnKind.Bit
        If strType = "INTEGER" OrElse strType.Contains("BIGINT") Then Return ColumnKind.Int8
        ' tinyint and smallint fall here and come back as 4-byte int, and a column declared
        ' INTEGER comes back as bigint, unlike SQL Server.
        If strType.Contains("INT") Then Return ColumnKind.Int4
        If strType.Contains("FLOAT") OrElse strType.Contains("REAL") OrElse strType.Contains("DOUBLE") Then Return ColumnKind.Float
        If strType.Contains("BLOB") OrElse strType.Contains("BINARY") Then Return ColumnKind.Binary
        Return ColumnKind.Text
    End Function

    Private Shared Function ToDecimal(ByVal oValue As Object) As Decimal
        Return Convert.ToDecimal(oValue, CultureInfo.InvariantCulture)
    End Function

    Private Shared Sub WriteColumnValue(ByVal w As BinaryWriter, ByVal kKind As ColumnKind, ByVal intScale As Integer, ByVal oValue As Object)
        If oValue Is DBNull.Value Then
            If kKind = ColumnKind.Text OrElse kKind = ColumnKind.Binary Then w.Write(UShort.MaxValue) Else w.Write(CByte(0))
            Return
        End If
        Select Case kKind
            Case ColumnKind.Int4
                w.Write(CByte(4))
                w.Write(Convert.ToInt32(oValue, CultureInfo.InvariantCulture))
            Case ColumnKind.Int8
                w.Write(CByte(8))
                w.Write(Convert.ToInt64(oValue, CultureInfo.InvariantCulture))
            Case ColumnKind.Bit
                w.Write(CByte(1))
                Dim strBit As String = Convert.ToString(oValue, CultureInfo.InvariantCulture)
                w.Write(CByte(If(strBit = "0" OrElse strBit.Equals("False", StringComparison.OrdinalIgnoreCase), 0, 1)))
            Case ColumnKind.Float
                w.Write(CByte(8))
                w.Write(Convert.ToDouble(oValue, CultureInfo.InvariantCulture))
            Case ColumnKind.DateTime
                Dim dtValue As Date = Date.Parse(Convert.ToString(oValue, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
                ' Days since 1900-01-01, then the time of day in 1/300 s.
                w.Write(CByte(8))
                w.Write(CInt((dtValue.Date - s_dtBaseDate).TotalDays))
                w.Write(CUInt((dtValue.TimeOfDay.Ticks * 3L + 50000L) \ 100000L))
            Case ColumnKind.Guid
                w.Write(CByte(16))
                w.Write(If(TypeOf oValue Is Byte(), New Guid(DirectCast(oValue, Byte())), Guid.Parse(CStr(oValue))).ToByteArray())
            Case ColumnKind.DecimalN
                Dim decValue As Decimal = Math.Round(ToDecimal(oValue), intScale)
                Dim abMagnitude As Byte() = New BigInteger(Math.Abs(decValue) * CDec(Math.Pow(10, intScale))).ToByteArray()
                Dim abValue(15) As Byte
                Array.Copy(abMagnitude, abValue, Math.Min(16, abMagnitude.Length))
                w.Write(CByte(17))
                w.Write(CByte(If(decValue < 0, 0, 1)))
                w.Write(abValue)
            Case ColumnKind.Binary
                Dim abValue As Byte() = DirectCast(oValue, Byte())
                w.Write(CUShort(abValue.Length))
                w.Write(abValue)
            Case Else
                Dim abValue As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(oValue, CultureInfo.InvariantCulture))
                w.Write(CUShort(abValue.Length))
                w.Write(abValue)
        End Select
    End Sub

    Private Shared Sub WriteDone(ByVal w As BinaryWriter, ByVal bytToken As Byte, ByVal intStatus As Integer, ByVal intCommand As Integer, ByVal lngCount As Long)
        w.Write(bytToken)
        w.Write(CUShort(intStatus))
        w.Write(CUShort(intCommand))
        w.Write(lngCount)
    End Sub

    ''' <summary>
    ''' ERROR token of severity 16, so the client throws a SqlException with the message.
    ''' </summary>
    Private Shared Sub WriteError(ByVal w As BinaryWriter, ByVal strMessage As String)
        Dim abMessage As Byte() = Encoding.Unicode.GetBytes(strMessage)
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + abMessage.Length + 1 + 1 + 4))
        w.Write(50000)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CUShort(strMessage.Length))
        w.Write(abMessage)
        w.Write(CByte(0))
        w.Write(CByte(0))
        w.Write(1)
    End Sub

#End Region

End Class
