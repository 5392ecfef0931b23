Imports System.Diagnostics
Imports System.Threading
Imports System.Xml.Serialization

''' <summary>
''' Shares the same server and data as DataLayerTests, so the site IDs here (51, 61, 62, 201, 202)
''' differ from theirs.
''' </summary>
<Collection("database")>
Public Class ProgramTests
    Private ReadOnly m_sisServer As StandInServer

    ''' <summary>
    ''' Runs before each test and undoes the connection string change made by the database
    ''' connection form test.
    ''' </summary>
    Public Sub New(ByVal sisServer As StandInServer)
        m_sisServer = sisServer
        g_strConnectionString = sisServer.ConnectionString
    End Sub

    ''' <summary>
    ''' Raw insert of a tag with grower 7, Smith, so reads of this RFID join to a lot and grower.
    ''' </summary>
    Private Sub InsertTag(ByVal strRFID As String, ByVal strLotNo As String)
        m_sisServer.Execute("INSERT INTO hTag (TagID, TagRFiD, TagLotNo, TagGrowerNo, TagGrowerName) VALUES (@ID, @RFID, @LotNo, 7, 'Smith')",
                            "@ID", Guid.NewGuid(), "@RFID", strRFID, "@LotNo", strLotNo)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndReadBack()
        g_appSettings.SiteID = 12
        g_appSettings.SiteName = "North Shed"
        g_appSettings.LastRFIDRecordDate = "01/12/2026 09:30:15"
        ' SaveSettings writes the global settings to the settings file, and LoadSettings builds a
        ' separate instance from that file.
        g_appSettings.SaveSettings()
        Dim apsRead As clsAppSettings = clsAppSettings.LoadSettings()
        Assert.Equal(12, apsRead.SiteID)
        Assert.Equal("North Shed", apsRead.SiteName)
        ' The date is kept as a string and comes back exactly as written, day first.
        Assert.Equal("01/12/2026 09:30:15", apsRead.LastRFIDRecordDate)
    End Sub

    <Fact>
    Public Sub AdminPasswordAcceptsOnlyTheAdminPassword()
        Using frm As New frmAdminPass
            frm.Show()
            ' An empty entry and the password with one extra character are both refused.
            ' DialogResult stays None, so the form stays open and shows the message.
            For Each strWrong As String In {"", "<ADMIN_PASSWORD>x"}
                frm.txtPassword.Text = strWrong
                frm.btnOK.PerformClick()
                Assert.Equal(DialogResult.None, frm.DialogResult)
                Assert.Equal("Wrong password! Please try again.", frm.lblMessage.Text)
            Next
            frm.txtPassword.Text = "<ADMIN_PASSWORD>"
            frm.btnOK.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        ' The built program keeps only the password's hash, not the password as a string.
        Dim strProgram As String = BitConverter.ToString(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ValtatiaWelveRel.exe")))
        ' Both sides are turned into dash-separated hex of UTF-16 bytes, so a substring search
        ' finds the password's byte run anywhere in the program file.
        Assert.DoesNotContain(BitConverter.ToString(Text.Encoding.Unicode.GetBytes("<ADMIN_PASSWORD>")), strProgram)
    End Sub

    <Fact>
    Public Sub DatabaseConnectionSavesTheEditedStringAndAnswersYes()
        ' The form takes its starting text from g_appSettings, which the next assertion checks.
        g_appSettings.SQLConnectionString = m_sisServer.ConnectionString
        Using frm As New frmDatabaseConnection
            frm.Show()
            Assert.Equal(m_sisServer.ConnectionString, frm.txtConnectionString.Text)
            frm.txtConnectionString.Text = m_sisServer.ConnectionString & ";Application Name=Edited"
            ' Saving writes both the settings file and the global connection string, as the two
            ' checks after the form is closed show.
            frm.btnSave.PerformClick()
            Assert.Equal(DialogResult.Yes, frm.DialogResult)
        End Using
        Assert.Equal(m_sisServer.ConnectionString & ";Application Name=Edited", clsAppSettings.LoadSettings().SQLConnectionString)
        Assert.Equal(m_sisServer.ConnectionString & ";Application Name=Edited", g_strConnectionString)
    End Sub

    <Fact>
    Public Sub ConnectToDatabaseTellsWhetherTheServerAnswers()
        Assert.True(clsMethods.ConnectToDatabase(m_sisServer.ConnectionString))
        ' An unreachable server gives False rather than an exception, and the 1-second timeout
        ' keeps the failure quick.
        Assert.False(clsMethods.ConnectToDatabase("Data Source=127.0.0.1,1;User ID=sa;Password=x;Connect Timeout=1"))
    End Sub

    <Fact>
    Public Sub SiteListShowsActiveSitesWithSiteIDHidden()
        m_sisServer.Execute("INSERT INTO hSite (SiteID, SiteCode, SiteName, IsActive) VALUES (201, 'SL1', 'List One', 1), (202, 'SL2', 'List Two', 0)")
        Using frm As New frmSiteList
            frm.Show()
            Dim dgvGrid As DataGridView = frm.dg
            Dim astrNames = dgvGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("SiteName").Value)).ToArray()
            Assert.Contains("List One", astrNames)
            Assert.DoesNotContain("List Two", astrNames)
            ' The ID column stays in the grid but hidden, while the other columns get spaced
            ' header texts.
            Assert.False(dgvGrid.Columns("SiteID").Visible)
            Assert.Equal("Site Code", dgvGrid.Columns("SiteCode").HeaderText)
            Assert.Equal("Site Name", dgvGrid.Columns("SiteName").HeaderText)
        End Using
    End Sub

    <Fact>
    Public Sub RFIDLogShowsTodaysFirstReadsByBatch()
        Dim strKey As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        InsertTag("R" & strKey, "L1")
        ' Site 51 gets batch A reading the tag at 12:00 and 13:00, then batch B at 14:00, all
        ' today.
        m_sisServer.InsertRead("A" & strKey, "R" & strKey, Date.Today.AddHours(12), 51)
        m_sisServer.InsertRead("A" & strKey, "R" & strKey, Date.Today.AddHours(13), 51)
        m_sisServer.InsertRead("B" & strKey, "R" & strKey, Date.Today.AddHours(14), 51)
        ' The form reads the site from these globals for its label and its query.
        g_intSiteID = 51
        g_strSiteName = "North"
        Using frm As New frmRFIDLog
            frm.Show()
            Dim dgvGrid As DataGridView = frm.gvRFID
            Assert.Equal("Site: 51-North", frm.lblSite.Text)
            ' One row per batch, newest first; A appears once despite its two reads.
            Assert.Equal({"B" & strKey, "A" & strKey}, dgvGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Batch").Value)))
            ' A's row shows 12:00, its first read rather than the 13:00 one, formatted day first.
            Assert.Equal(Date.Today.AddHours(12).ToString("dd/MM/yyyy HH:mm:ss"), dgvGrid.Rows(1).Cells("Date and Time").FormattedValue)
        End Using
    End Sub

    ''' <summary>
    ''' Copies the built program into its own folder with its own settings, starts it with Mono and
    ''' waits until its settings file shows what the test waits for.
    ''' </summary>
    Private Function RunProgram(ByVal apsStart As clsAppSettings, ByVal fnDone As Func(Of clsAppSettings, Boolean), ByVal actWhileRunning As Action, Optional ByVal strLanguage As String = "en_AU.UTF-8") As clsAppSettings
        ' A new folder for each run keeps every program's settings file apart.
        Dim strFolder As String = Path.Combine(m_sisServer.Folder, "program-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(strFolder, "Images"))
        For Each strFile As String In {"ValtatiaWelveRel.exe", "ValtatiaWelveRel.exe.config", "Infragistics.Win.UltraWinGrid.dll", Path.Combine("Images", "Cyrofen.ico")}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strFile), Path.Combine(strFolder, strFile))
        Next
        Dim xsSettings As New XmlSerializer(GetType(clsAppSettings))
        ' The program reads and writes its settings under this name in its working directory.
        Dim strSettings As String = Path.Combine(strFolder, g_strAppSettingFileName)
        Using swFile As New StreamWriter(strSettings)
            xsSettings.Serialize(swFile, apsStart)
        End Using
        Dim psiProgram As New ProcessStartInfo("mono", "ValtatiaWelveRel.exe") With {.WorkingDirectory = strFolder, .UseShellExecute = False}
        ' LANG sets the program's culture, so a caller can check that dates stay day first under a
        ' month-first culture.
        psiProgram.EnvironmentVariables("LANG") = strLanguage
        ' MONO_IOMAP=all makes Mono ignore case and path separator differences when opening files.
        psiProgram.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim pProgram As Process = Process.Start(psiProgram)
        Try
            Dim apsRead As clsAppSettings = apsStart
            Dim dtGiveUp As Date = Date.Now.AddSeconds(40)
            Dim blnActed As Boolean = False
            Do
                Thread.Sleep(250)
                ' Mono under Xvfb now and then cannot open the display in a started process, which
                ' then ends at once; such a start is made again.
                If pProgram.HasExited AndAlso Not blnActed Then pProgram = Process.Start(psiProgram)
                ' The program may be writing the file at that moment, giving a locked file or
                ' partial XML that XmlSerializer rejects with InvalidOperationException. The read
                ' is tried again on the next round.
                Try
                    Using srFile As New StreamReader(strSettings)
                        apsRead = CType(xsSettings.Deserialize(srFile), clsAppSettings)
                    End Using
                Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is InvalidOperationException
                    Continue Do
                End Try
                ' Waits until the program has written a baseline date, then runs the caller's
                ' action once. After that, blnActed stops the program from being restarted.
                If Not blnActed AndAlso apsRead.LastRFIDRecordDate <> "" Then
                    actWhileRunning()
                    blnActed = True
                End If
            Loop Until (blnActed AndAlso fnDone(apsRead)) OrElse Date.Now > dtGiveUp
            Return apsRead
        Finally
            ' Kill in Finally ends the program whether the loop returns or throws.
            pProgram.Kill()
        End Try
    End Function

    <Fact>
    Public Sub ProgramStartsAndSavesTheSitesLatestReadAsBaseline()
        Dim strKey As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        m_sisServer.InsertRead("S" & strKey, "R" & strKey, New Date(2026, 11, 30, 8, 15, 42), 61)
        Dim apsRead = RunProgram(New clsAppSettings With {.SQLConnectionString = m_sisServer.ConnectionString, .SiteID = 61, .SiteName = "South"},
                                 Function(aps) True, Sub() Return)
        ' The baseline is the site's latest read, written as dd/MM/yyyy HH:mm:ss.
        Assert.Equal("30/11/2026 08:15:42", apsRead.LastRFIDRecordDate)
    End Sub

    <Fact>
    Public Sub MonitorTickMovesTheBaselineToANewReadInMonthFirstSettings()
        Dim strKey As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        InsertTag("R" & strKey, "L1")
        m_sisServer.InsertRead("M" & strKey, "R" & strKey, New Date(2026, 11, 30, 8, 0, 0), 62)
        ' Starts under a month-first culture, adds a 09:00 read once the 08:00 baseline is saved,
        ' and waits until a monitor tick has recorded LastRFIDRecordCheck.
        Dim apsRead = RunProgram(New clsAppSettings With {.SQLConnectionString = m_sisServer.ConnectionString, .SiteID = 62, .SiteName = "East"},
                                 Function(aps) aps.LastRFIDRecordCheck <> "",
                                 Sub() m_sisServer.InsertRead("N" & strKey, "R" & strKey, New Date(2026, 11, 30, 9, 0, 0), 62), "en_US.UTF-8")
        ' The baseline moves to the new read and is still written day first.
        Assert.Equal("30/11/2026 09:00:00", apsRead.LastRFIDRecordDate)
        Assert.NotEqual("", apsRead.LastRFIDRecordCheck)
    End Sub
End Class
