' Runs a tray-resident RFID monitor. Main ends other processes with the same name, copies the
' stored settings into globals, then tries the database connection. If the connection fails, it
' offers the connection dialog and tries again only when that dialog returns Yes. Once connected
' with a site chosen, Main builds the tray icon, its menu and a 10-second timer, stores a baseline
' record date, and runs a message loop with no main form. Each tick reads rows newer than that
' baseline, moves the baseline forward, and either refreshes an open log form or shows a balloon.
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Data.Sql
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading
Module mdlStartUp
    ''' <summary>
    ''' Application.Run is given no form, so this icon and its context menu are the only entry
    ''' points for the user.
    ''' </summary>
    Dim WithEvents m_NotifyIcon As New NotifyIcon
    ''' <summary>
    ''' The four menu items are assigned in Main; WithEvents connects them to the Click handlers
    ''' below.
    ''' </summary>
    Dim WithEvents m_RFIDMenu As ToolStripItem
    Dim WithEvents m_dbMenu As ToolStripItem
    Dim WithEvents m_siteMenu As ToolStripItem
    Dim WithEvents m_exitMenu As ToolStripItem
    Dim WithEvents m_tmrMonitor As System.Windows.Forms.Timer

    ''' <summary>
    ''' Matches by process name, so every other running copy of this program is ended. The first
    ''' exception stops the loop, and any processes not yet reached keep running.
    ''' </summary>
    Private Sub KillProcess()
        Try
            For Each p As Process In System.Diagnostics.Process.GetProcesses()
                If p.ProcessName = Process.GetCurrentProcess().ProcessName AndAlso p.Id <> Process.GetCurrentProcess().Id Then p.Kill()
            Next
        Catch ex As Exception
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Must run before Main's connection attempt, which reads g_strConnectionString.
    ''' </summary>
    Private Sub ConfigurationSettings()
        g_strConnectionString = g_appSettings.SQLConnectionString
        g_intSiteID = g_appSettings.SiteID
        g_strSiteName = g_appSettings.SiteName
    End Sub
    ''' <summary>
    ''' Activates a log form that is already open rather than opening a second one. The modal dialog
    ''' still pumps messages, so the monitor timer keeps ticking and can call RefreshData on it.
    ''' </summary>
    Private Sub OpenRFIDLogForm()
        Try
            If Application.OpenForms("frmRFIDLog") IsNot Nothing Then
                Application.OpenForms("frmRFIDLog").Activate()
            Else
                Using frm As New frmRFIDLog
                    frm.ShowDialog()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show("Open RFID form error: " & ex.Message)
        End Try
    End Sub
    Private Sub RFIDMenu_Click(sender As System.Object, e As System.EventArgs) Handles m_RFIDMenu.Click
        OpenRFIDLogForm()
    End Sub
    Private Sub m_dbMenu_Click(sender As System.Object, e As System.EventArgs) Handles m_dbMenu.Click
        Using frm As New frmAdminPass
            If frm.ShowDialog() = DialogResult.OK Then
                Using frmConnection As New frmDatabaseConnection
                    frmConnection.ShowDialog()
                End Using
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Saves the new site only to the stored settings and then shows the restart screen.
    ''' g_intSiteID is set only in ConfigurationSettings and Main, so the running monitor keeps
    ''' polling the old site.
    ''' </summary>
    Private Sub m_siteMenu_Click(sender As System.Object, e As System.EventArgs) Handles m_siteMenu.Click
        Using frm As New frmAdminPass
            If frm.ShowDialog() = DialogResult.OK Then
                Dim frmSites As New frmSiteList
                If frmSites.ShowDialog() = DialogResult.OK Then
                    g_appSettings.SiteID = frmSites.SelectedSiteID
                    g_appSettings.SiteName = frmSites.SelectedSiteName
                    g_appSettings.SaveSettings()
                    Using rs As New frmRestartScreen
                        rs.ShowDialog()
                    End Using
                End If
            End If
        End Using
    End Sub
    Private Sub exitMenu_Click(sender As System.Object, e As System.EventArgs) Handles m_exitMenu.Click
        Application.Exit()
    End Sub
    <STAThread()>
    Public Sub Main()
        KillProcess()
        ConfigurationSettings()
        ' Each pass tries to connect. The loop repeats only when the connection dialog at the
        ' bottom returns Yes.
        Do
            If clsMethods.ConnectToDatabase(g_strConnectionString) = True Then
                ' A site ID of zero or less means none is stored. If the user cancels the picker,
                ' the ID stays at zero or less, so the check below leaves the loop and Main
                ' returns, which ends the program.
                If g_intSiteID <= 0 Then
                    Using frm As New frmSiteList
                        If frm.ShowDialog() = DialogResult.OK Then
                            g_appSettings.SiteID = frm.SelectedSiteID
                            g_appSettings.SiteName = frm.SelectedSiteName
                            g_appSettings.SaveSettings()
                            g_intSiteID = frm.SelectedSiteID
                            g_strSiteName = frm.SelectedSiteName
                        Else
                            MessageBox.Show("Site has not been selected!" & vbCrLf & vbCrLf & "Application is closing now", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End Using
                End If
                If g_intSiteID > 0 Then
                    With m_NotifyIcon
                        ' The relative path resolves against the current working directory.
                        .Icon = New Drawing.Icon("Images\Cyrofen.ico")
                        .Text = Application.ProductName & " has started."
                        .Visible = True

                        .BalloonTipTitle = Application.ProductName & " " & Application.ProductVersion
                        .BalloonTipText = "Monitoring RFID records..."
                        .BalloonTipIcon = ToolTipIcon.Info
                        .Visible = True
                        .ShowBalloonTip(10)
                    End With

                    Dim ctxMenu As New ContextMenuStrip
                    With ctxMenu
                        m_RFIDMenu = .Items.Add("&RFID Tracking")
                        m_dbMenu = .Items.Add("&Database")
                        m_siteMenu = .Items.Add("&Site")
                        m_exitMenu = .Items.Add("&Exit")
                        m_NotifyIcon.ContextMenuStrip = ctxMenu
                    End With

                    ' With an interval of 10000 ms the database is polled every 10 seconds. The
                    ' Tick handler runs on the UI thread inside the message loop.
                    m_tmrMonitor = New System.Windows.Forms.Timer
                    m_tmrMonitor.Interval = 10000
                    m_tmrMonitor.Start()
                    m_tmrMonitor.Enabled = True

                    Dim dtLatestRFID As Date = clsDbhBuffer.GetLatestRecordDate(g_intSiteID)
                    ' Sets the baseline so the first tick reports only records newer than startup.
                    ' ParseExact in the tick handler reads this string back, so this format and
                    ' that parse must stay in step, in any regional settings.
                    g_appSettings.LastRFIDRecordDate = dtLatestRFID.ToString("dd/MM/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                    g_appSettings.SaveSettings()
                    ' Blocks until Application.Exit is called from the Exit menu. Exit Sub then
                    ' skips the connection dialog in the loop condition.
                    Application.Run()
                    Exit Sub
                Else
                    Exit Do
                End If
            End If
        Loop While (New frmDatabaseConnection).ShowDialog() = DialogResult.Yes
    End Sub
    Private Sub m_tmrMonitor_Tick(sender As Object, e As System.EventArgs) Handles m_tmrMonitor.Tick
        Try

            ' Fetches rows for this site that are newer than the baseline. ParseExact throws if
            ' the stored string does not match the format, and the Catch below reports that.
            Dim dt As DataTable = clsDbhBuffer.GetRFIDDataTable(Date.ParseExact(g_appSettings.LastRFIDRecordDate, "dd/MM/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture), g_intSiteID)
            g_appSettings.LastRFIDRecordCheck = Date.Now.ToString("dd/MM/yyyy HH:mm:ss")
            If dt.Rows.Count > 0 Then
                ' The new baseline is the newest of these rows (the first one), so a read added
                ' after this fetch is still newer than it and found by the next tick.
                Dim dtLatestRFID As Date = dt.Rows(0)("Date and Time")
                ' For example, with a baseline of 10:00:00 and rows at 10:00:07 then 10:00:04, the
                ' baseline becomes 10:00:07.
                g_appSettings.LastRFIDRecordDate = dtLatestRFID.ToString("dd/MM/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)

                Dim forms As FormCollection = Application.OpenForms
                ' When the log form is open, its data is refreshed in place and no balloon is
                ' shown.
                If forms("frmRFIDLog") IsNot Nothing Then
                    CType(forms("frmRFIDLog"), frmRFIDLog).RefreshData()
                Else
                    m_NotifyIcon.BalloonTipText = "Found " & dt.Rows.Count & " new RFID record(s)..."
                    m_NotifyIcon.ShowBalloonTip(10)
                End If
            End If
            ' Runs on every successful tick, so the last-check time is saved even when no rows
            ' came back.
            g_appSettings.SaveSettings()
        Catch ex As Exception
            ' The timer waits while the message is shown, so errors do not stack up.
            m_tmrMonitor.Stop()
            MessageBox.Show("RFID Monitoring error: " & ex.Message)
            m_tmrMonitor.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Clicking a "new records" balloon opens the same log form as the RFID Tracking menu item.
    ''' </summary>
    Private Sub m_NotifyIcon_BalloonTipClicked(sender As Object, e As System.EventArgs) Handles m_NotifyIcon.BalloonTipClicked
        OpenRFIDLogForm()
    End Sub
End Module
