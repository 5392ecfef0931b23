''' <summary>
''' Asks for the administrator password before the Database and Site menus open their windows.
''' </summary>
Public Class frmAdminPass

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If txtPassword.Text = g_AdminPassword Then
            DialogResult = DialogResult.OK
        Else
            ' A wrong or empty password keeps the window open.
            lblMessage.Text = "Wrong password! Please try again."
            txtPassword.SelectAll()
        End If
    End Sub

End Class
