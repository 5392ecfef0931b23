''' <summary>
''' Tells that the new site takes effect after a restart, then starts a new instance of the
''' program; the new instance's KillProcess ends this one.
''' </summary>
Public Class frmRestartScreen

    Private Sub btnRestart_Click(sender As Object, e As EventArgs) Handles btnRestart.Click
        Application.Restart()
    End Sub

End Class
