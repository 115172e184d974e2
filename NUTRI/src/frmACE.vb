''' <summary>
''' Form with two buttons. One launches tools\AccessDatabaseEngine.exe from the startup folder, and
''' both then terminate the whole application with End.
''' </summary>
Public Class frmACE
    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim FileACE As String = "\tools\AccessDatabaseEngine.exe"
        Process.Start(Application.StartupPath & FileACE)
        End

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        End
    End Sub
End Class
