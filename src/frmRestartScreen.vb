''' <summary>
''' Tells that the new site takes effect after a restart, then starts a new instance of the
''' program and ends this one.
''' </summary>
Public Class frmRestartScreen

    Private Sub btnRestart_Click(sender As Object, e As EventArgs) Handles btnRestart.Click
        Application.Restart()
        ' Under Mono, the exit inside Restart ends only this dialog's message loop, and the new
        ' instance's KillProcess does not find this one (Mono names other processes mono-sgen),
        ' so this instance ends here.
        End
    End Sub

End Class
