''' <summary>
''' Shows today's RFID records for the current site in a grid grouped by batch. Load sets the site
''' label, fills the grid through RefreshData and only then starts the timer. Each tick refreshes
''' the last-check and today's-date labels but does not reload the grid rows.
''' </summary>
Public Class frmRFIDLog

    Public Sub RefreshData()

        Try
            Dim dt As DataTable = clsDbhBuffer.GetRFIDDataTable(DateTime.Today, g_intSiteID)
            ' With no rows for today the grid is emptied, so no earlier day's rows stay on screen.
            gvRFID.DataSource = dt
            If dt.Rows.Count > 0 Then
                ' The second True groups rows by Batch rather than only sorting them, so ExpandAll
                ' then opens every batch group.
                gvRFID.DisplayLayout.Bands(0).SortedColumns.Add("Batch", True, True)
                gvRFID.Rows.ExpandAll(True)
                gvRFID.DisplayLayout.Bands(0).IndentationGroupByRow = 50
            End If
        Catch ex As Exception
            ' If loading throws, DataSource is not replaced and the grid keeps its earlier rows.
            MessageBox.Show("RFID Monitoring error: " & ex.Message)
        End Try

    End Sub

    Private Sub frmRFIDLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        lblSite.Text = "Site: " & g_intSiteID & "-" & g_strSiteName
        RefreshData()
        tmrCheck.Enabled = True

    End Sub

    Private Sub gvRFID_InitializeLayout(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gvRFID.InitializeLayout

        With e.Layout
            .Bands(0).Columns("Date and Time").Width = 130
            .Bands(0).Columns("Date and Time").Format = "dd/MM/yyyy HH:mm:ss"
            .Bands(0).Columns("Grower Name").Width = 170
        End With

    End Sub

    Private Sub tmrCheck_Tick(sender As Object, e As EventArgs) Handles tmrCheck.Tick

        lblLastCheck.Text = g_appSettings.LastRFIDRecordCheck
        lblToday.Text = DateTime.Now.ToString("dd/MM/yyyy")

    End Sub

End Class
