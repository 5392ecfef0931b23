<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Joins the "database" collection, so xUnit gives every test class in it the one StandInServer
''' fixture, built once and disposed after the last test. With parallel runs turned off for the
''' assembly, tests take turns on the shared database and on the global connection string.
''' </summary>
<Collection("database")>
Public Class DataLayerTests
    Private ReadOnly m_sisServer As StandInServer

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts by pointing
    ''' g_strConnectionString back at the fixture's server. This undoes any change a previous test
    ''' made, such as the unreachable server set in the sort test.
    ''' </summary>
    Public Sub New(ByVal sisServer As StandInServer)
        m_sisServer = sisServer
        g_strConnectionString = sisServer.ConnectionString
    End Sub

    ''' <summary>
    ''' Fills the values the tag tests read back (RFID, lot number, the 12.5 weight, grower number
    ''' and name, creation date) and passes Nothing for the rest, so those columns are stored as
    ''' nulls, as IsTagBaleNoNull checks.
    ''' </summary>
    Private Shared Function InsertTag(ByVal strRFID As String, ByVal strLotNo As String, ByVal intGrowerNo As Integer, ByVal strGrowerName As String) As Guid
        Return clsDbhTag.Insert("T-" & strRFID, strRFID, Nothing, Nothing, Nothing, Nothing, 2026, strLotNo, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 12.5, Nothing, Nothing,
                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, intGrowerNo, strGrowerName, Nothing, Nothing, Nothing, Nothing, New Date(2026, 12, 1), Nothing, Nothing, Nothing, Nothing, Nothing, True)
    End Function

    <Fact>
    Public Sub BufferRowsAreInsertedReadUpdatedAndDeleted()
        Dim dtCreated As New Date(2026, 12, 1, 9, 30, 15)
        ' The last argument is Nothing, so the sent date column stays null while BufferIsSent is
        ' True.
        Dim guidID As Guid = clsDbhBuffer.Insert("B1", "RF1", "Reader 1", "R1", "IN", 1.25D, -2.5D, dtCreated, True, Nothing)
        Dim drhRow = clsDbhBuffer.GetDataRow(guidID)
        Assert.Equal("RF1", drhRow.BufferRFID)
        Assert.Equal(dtCreated, drhRow.BufferCreated)
        Assert.Equal(-2.5D, drhRow.BufferLongitude)
        Assert.True(drhRow.BufferIsSent)
        ' A null column is checked through the typed row's Is...Null method, because reading the
        ' property itself on a DBNull value throws in a typed DataSet.
        Assert.True(drhRow.IsBufferSentDateTimeNull())

        ' The batch name carries the row's own ID, so filtering by it finds exactly this row even
        ' though the database keeps rows from earlier tests.
        Dim strBatch As String = "Batch-" & guidID.ToString("N")
        ' Update takes the row ID and any number of parameters, each naming a column by "@" plus
        ' the column name. Only those columns change.
        clsDbhBuffer.Update(guidID, New SqlParameter("@BufferBatch", strBatch), New SqlParameter("@BufferIsSent", False))
        Dim dthByBatch = clsDbhBuffer.GetDataTable(New SqlParameter("@BufferBatch", strBatch))
        Assert.Equal(1, dthByBatch.Count)
        Assert.False(dthByBatch(0).BufferIsSent)
        ' The LIKE prefix is the first 12 characters: "Batch-" plus the first 6 hex digits of the
        ' ID. Other rows are not expected to share it, so row 0 is this one.
        Assert.Equal(guidID, clsDbhBuffer.GetDataTableLike(New SqlParameter("@BufferBatch", strBatch.Substring(0, 12) & "%"))(0).BufferID)

        clsDbhBuffer.Delete(guidID)
        ' After Delete, GetDataRow answers Nothing for the missing ID rather than throwing.
        Assert.Null(clsDbhBuffer.GetDataRow(guidID))
    End Sub

    <Fact>
    Public Sub TagRowsAreInsertedReadUpdatedAndDeleted()
        ' A fresh GUID keeps the RFID unique across runs, so the RFID filter below matches one
        ' row.
        Dim strRFID As String = "RF-" & Guid.NewGuid().ToString("N")
        Dim guidID As Guid = InsertTag(strRFID, "L1", 7, "Smith")
        Dim drhRow = clsDbhTag.GetDataRow(guidID)
        Assert.Equal(strRFID, drhRow.TagRFiD)
        Assert.Equal(12.5, drhRow.TagTotalCoreWgt)
        Assert.Equal(New Date(2026, 12, 1), drhRow.TagDateCreated)
        Assert.True(drhRow.IsTagBaleNoNull())

        ' Parameters may carry different types; here a string and an integer go through the same
        ' Update call.
        clsDbhTag.Update(guidID, New SqlParameter("@TagLotNo", "L2"), New SqlParameter("@TagGrowerNo", 8))
        Dim dthByRFID = clsDbhTag.GetDataTable(New SqlParameter("@TagRFiD", strRFID))
        Assert.Equal(1, dthByRFID.Count)
        Assert.Equal("L2", dthByRFID(0).TagLotNo)
        Assert.Equal(8, dthByRFID(0).TagGrowerNo)
        ' Here the prefix is "RF-" plus 9 hex digits.
        Assert.Equal(guidID, clsDbhTag.GetDataTableLike(New SqlParameter("@TagRFiD", strRFID.Substring(0, 12) & "%"))(0).TagID)

        clsDbhTag.Delete(guidID)
        Assert.Null(clsDbhTag.GetDataRow(guidID))
    End Sub

    <Fact>
    Public Sub DeviceRowsAreInsertedReadUpdatedAndDeleted()
        Dim strName As String = "Gate-" & Guid.NewGuid().ToString("N")
        ' The two Boolean arguments True and False come back as DeviceIsActive and DeviceIsNew
        ' below.
        Dim guidID As Guid = clsDbhDevice.Insert(strName, "127.0.0.1", 4, "00-11", "user", "secret", "North", "IN", New Date(2026, 12, 2, 8, 0, 0), True, False, 1, 2)
        Dim drhRow = clsDbhDevice.GetDataRow(guidID)
        Assert.Equal(strName, drhRow.DeviceName)
        Assert.Equal(4, drhRow.DeviceCode)
        Assert.True(drhRow.DeviceIsActive)
        Assert.False(drhRow.DeviceIsNew)

        clsDbhDevice.Update(guidID, New SqlParameter("@DeviceLocation", "South"), New SqlParameter("@DeviceIsActive", False))
        Dim dthByName = clsDbhDevice.GetDataTable(New SqlParameter("@DeviceName", strName))
        Assert.Equal(1, dthByName.Count)
        Assert.Equal("South", dthByName(0).DeviceLocation)
        Assert.False(dthByName(0).DeviceIsActive)
        ' Here the prefix is "Gate-" plus 7 hex digits.
        Assert.Equal(guidID, clsDbhDevice.GetDataTableLike(New SqlParameter("@DeviceName", strName.Substring(0, 12) & "%"))(0).DeviceID)

        clsDbhDevice.Delete(guidID)
        Assert.Null(clsDbhDevice.GetDataRow(guidID))
    End Sub

    <Fact>
    Public Sub TransactionOverloadsCommitAndRollBack()
        ' Each overload that takes a connection and transaction first runs inside that transaction
        ' instead of opening its own connection.
        Dim guidKept, guidDropped As Guid
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using stTransaction As SqlTransaction = scConnection.BeginTransaction()
                guidKept = clsDbhBuffer.Insert(scConnection, stTransaction, "BT", "RF-T", "Reader", "R", "IN", 0D, 0D, Date.Today, Nothing, Nothing)
                stTransaction.Commit()
            End Using
            Using stTransaction As SqlTransaction = scConnection.BeginTransaction()
                guidDropped = clsDbhBuffer.Insert(scConnection, stTransaction, "BT", "RF-T", "Reader", "R", "IN", 0D, 0D, Date.Today, Nothing, Nothing)
                ' The uncommitted row can only be seen through the same connection and
                ' transaction; a plain read on another connection would not see it.
                Assert.NotNull(clsDbhBuffer.GetDataRow(scConnection, stTransaction, guidDropped))
                stTransaction.Rollback()
            End Using
        End Using
        ' The plain overloads open their own connection, so they show only what was committed: the
        ' kept row is there and the rolled-back one is gone.
        Assert.NotNull(clsDbhBuffer.GetDataRow(guidKept))
        Assert.Null(clsDbhBuffer.GetDataRow(guidDropped))
    End Sub

    <Fact>
    Public Sub SortedReadsUseTheSortAndRefuseAllButColumnsAndDirections()
        ' Two rows in batch "BS" are created a day apart, so a descending sort on BufferCreated
        ' must put RF-S2 first.
        clsDbhBuffer.Insert("BS", "RF-S1", "Reader", "R", "IN", 0D, 0D, New Date(2026, 1, 2), Nothing, Nothing)
        clsDbhBuffer.Insert("BS", "RF-S2", "Reader", "R", "IN", 0D, 0D, New Date(2026, 1, 3), Nothing, Nothing)
        Dim dthSorted = clsDbhBuffer.GetDataTableSort("[BufferCreated] DESC", New SqlParameter("@BufferBatch", "BS"))
        Assert.Equal("RF-S2", dthSorted(0).BufferRFID)
        ' A comma list mixing bare and bracketed columns, with and without a direction, passes the
        ' check. The random ID simply finds no rows in the "hTag" table.
        Assert.Empty(clsDbhTag.GetDataSetSort("TagSeason DESC, [TagLotNo]", Guid.NewGuid()).Tables("hTag").Rows)

        ' Nothing listens on port 1, so only the checks, made before connecting, can give these messages.
        g_strConnectionString = "Data Source=127.0.0.1,1;User ID=sa;Password=x;Connect Timeout=1"
        ' A second statement after a semicolon is refused with an ApplicationException, not a
        ' connection error.
        Assert.Contains("Invalid sort expression", Assert.Throws(Of ApplicationException)(Function() clsDbhBuffer.GetDataTableSort("[BufferCreated]; DELETE FROM hBuffer")).Message)
        Assert.Contains("Invalid sort expression", Assert.Throws(Of ApplicationException)(Function() clsDbhTag.GetDataTableSort("TagLotNo'")).Message)
        ' The Like-and-sort read gives its own message wording for the same kind of refusal.
        Assert.Contains("Invalid ORDER BY clause", Assert.Throws(Of ApplicationException)(Function() clsDbhDevice.GetDataTableLikeSort("DeviceName;", New SqlParameter("@DeviceName", "Gate%"))).Message)
        ' A further word or an expression is refused too, not sent to the server.
        Assert.Contains("Invalid sort expression", Assert.Throws(Of ApplicationException)(Function() clsDbhBuffer.GetDataTableSort("[BufferCreated] DESC [BufferRFID]")).Message)
        ' A function call in place of a column is refused by both the DataSet Sort and LikeSort
        ' reads.
        Assert.Contains("Invalid sort expression", Assert.Throws(Of ApplicationException)(Function() clsDbhTag.GetDataSetSort("LEN(TagDescription)", Guid.NewGuid())).Message)
        Assert.Contains("Invalid sort expression", Assert.Throws(Of ApplicationException)(Function() clsDbhTag.GetDataSetLikeSort("LEN(TagDescription)", New SqlParameter("@TagLotNo", "L%"))).Message)
    End Sub

    <Fact>
    Public Sub SiteListHoldsActiveSitesByName()
        ' Site rows go in as raw SQL. IDs 101–103 stay apart from the 2xx sites used in
        ' ProgramTests.
        m_sisServer.Execute("INSERT INTO hSite (SiteID, SiteCode, SiteName, IsActive) VALUES (101, 'Z', 'Zeta', 1), (102, 'A', 'Alpha', 0), (103, 'B', 'Beta', 1)")
        Dim astrNames = clsDBhSite.GetSiteDataTable().Rows.Cast(Of DataRow)().Select(Function(dr) CStr(dr("SiteName"))).ToArray()
        ' Only this test's names are kept, since other tests add sites. Alpha is inactive and
        ' dropped, and Beta coming before Zeta despite ID 103 against 101 shows the order is by
        ' name.
        Assert.Equal({"Beta", "Zeta"}, astrNames.Where(Function(s) s = "Alpha" OrElse s = "Beta" OrElse s = "Zeta"))
    End Sub

    <Fact>
    Public Sub MonitorQueriesGiveTheSitesLatestAndFirstNewReads()
        ' An 8-hex-digit key makes the batch and RFID values unique to this run.
        Dim strKey As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        InsertTag("A" & strKey, "L1", 7, "Smith")
        InsertTag("B" & strKey, "L2", 8, "Jones")
        Dim dtDay As New Date(2026, 11, 20)
        ' Site 41 gets: batch X reading tag A at 10:00 and 10:05, then batch Y reading tag A at
        ' 10:06 and tag B at 10:07. The 10:08 read of batch Z belongs to site 42.
        m_sisServer.InsertRead("X" & strKey, "A" & strKey, dtDay.AddHours(10), 41)
        m_sisServer.InsertRead("X" & strKey, "A" & strKey, dtDay.AddHours(10).AddMinutes(5), 41)
        m_sisServer.InsertRead("Y" & strKey, "A" & strKey, dtDay.AddHours(10).AddMinutes(6), 41)
        m_sisServer.InsertRead("Y" & strKey, "B" & strKey, dtDay.AddHours(10).AddMinutes(7), 41)
        m_sisServer.InsertRead("Z" & strKey, "A" & strKey, dtDay.AddHours(10).AddMinutes(8), 42)

        ' The latest read at site 41 is 10:07; Z's later 10:08 read is ignored because it is at
        ' another site.
        Assert.Equal(dtDay.AddHours(10).AddMinutes(7), clsDbhBuffer.GetLatestRecordDate(41))
        ' With a cut-off of 10:01, batch X, whose first read at 10:00 is earlier, is left out
        ' despite its 10:05 read. Y's two tags come back newest first, each joined to its tag's
        ' lot and grower.
        Dim dtReads As DataTable = clsDbhBuffer.GetRFIDDataTable(dtDay.AddHours(10).AddMinutes(1), 41)
        Assert.Equal({"Y" & strKey & "/L2/8/Jones", "Y" & strKey & "/L1/7/Smith"},
                     dtReads.Rows.Cast(Of DataRow)().Select(Function(dr) dr("Batch") & "/" & dr("Lot No") & "/" & dr("Grower No") & "/" & dr("Grower Name")))

        ' A site with no reads yet: the default date, and a cut-off from it that finds nothing.
        Assert.Equal(Date.MinValue, clsDbhBuffer.GetLatestRecordDate(43))
        Assert.Equal(0, clsDbhBuffer.GetRFIDDataTable(Date.MinValue, 43).Rows.Count)
    End Sub

    <Fact>
    Public Sub FailingStatementReachesTheCallerWithTheSqlException()
        ' A column that does not exist fails on the server for any ID. The SqlException arrives
        ' wrapped in an ApplicationException whose message names the column.
        Dim exError = Assert.Throws(Of ApplicationException)(Sub() clsDbhBuffer.Update(Guid.NewGuid(), New SqlParameter("@NoSuchColumn", 1)))
        Assert.IsType(Of SqlException)(exError.InnerException)
        Assert.Contains("NoSuchColumn", exError.Message)
    End Sub
End Class
