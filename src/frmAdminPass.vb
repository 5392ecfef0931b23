''' <summary>
''' Asks for the administrator password before the Database and Site menus open their windows.
''' </summary>
Public Class frmAdminPass

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The typed text is hashed as g_AdminPasswordHash was, and the two hashes are compared.
        Dim strHash As String
        Using rdbPassword As New Security.Cryptography.Rfc2898DeriveBytes(txtPassword.Text, Convert.FromBase64String(g_AdminPasswordSalt), 10000)
            strHash = Convert.ToBase64String(rdbPassword.GetBytes(32))
        End Using
        If strHash = g_AdminPasswordHash Then
            DialogResult = DialogResult.OK
        Else
            ' A wrong or empty password keeps the window open.
            lblMessage.Text = "Wrong password! Please try again."
            txtPassword.SelectAll()
        End If
    End Sub

End Class
