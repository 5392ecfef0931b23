' A modal picker that fills an Infragistics grid with the site table on load, lets the user
' confirm the active row, and hands the chosen site back through SelectedSiteID and
' SelectedSiteName. Setting the form's DialogResult closes it, so the caller reads the properties
' after ShowDialog returns OK; on Cancel they keep their defaults of 0 and "".
Imports Infragistics.Win.UltraWinGrid

Public Class frmSiteList
    ' Properties
    Public Property SelectedSiteID As Integer = 0
    Public Property SelectedSiteName As String = ""

    ' Load data from the database into data grid
    Private Sub LoadSites()
        Dim dt As DataTable

        dt = clsDBhSite.GetSiteDataTable
        dg.DataSource = dt
    End Sub

    Private Sub frmSiteList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            LoadSites()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Dim id As Integer
        Dim name As String

        If dg.ActiveRow IsNot Nothing Then
            id = CInt(dg.ActiveRow.Cells("SiteID").Value)
            ' Appending an empty string means a Nothing cell value becomes an empty name rather
            ' than Nothing.
            name = dg.ActiveRow.Cells("SiteName").Value & ""

            If MessageBox.Show("Site '" & name & "' has been selected!" & vbCrLf & vbCrLf & "Are you sure you want to continue?",
                               "Confirmation",
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Question,
                               MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                ' Set properties
                SelectedSiteID = id
                SelectedSiteName = name
                ' Assigning DialogResult closes the modal form; answering No leaves it open with
                ' the properties unchanged.
                DialogResult = DialogResult.OK
            End If
        Else
            MessageBox.Show("No record selected! Please select one.", "Warning")
        End If
    End Sub

    ' Close current form
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ' Rename columns and hide unwanted columns
    Private Sub dg_InitializeLayout(sender As Object, e As InitializeLayoutEventArgs) Handles dg.InitializeLayout
        ' The column is only hidden, so SiteID stays in the bound data where btnSelect_Click reads
        ' it.
        e.Layout.Bands(0).Columns("SiteID").Hidden = True

        e.Layout.Bands(0).Columns("SiteCode").Header.Caption = "Site Code"
        e.Layout.Bands(0).Columns("SiteCode").Width = 80
        e.Layout.Bands(0).Columns("SiteName").Header.Caption = "Site Name"
    End Sub
End Class
