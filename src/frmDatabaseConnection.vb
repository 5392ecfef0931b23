''' <summary>
''' Edits the connection string. Save stores it and answers Yes, so start-up tries to connect
''' again; Cancel changes nothing.
''' </summary>
Public Class frmDatabaseConnection

    Private Sub frmDatabaseConnection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtConnectionString.Text = g_appSettings.SQLConnectionString
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        g_appSettings.SQLConnectionString = txtConnectionString.Text
        g_appSettings.SaveSettings()
        g_strConnectionString = txtConnectionString.Text
        DialogResult = DialogResult.Yes
    End Sub

End Class
