''' <summary>
''' Shows the application's title and "Versione" followed by its version number on load.
''' </summary>
Public NotInheritable Class frmSplashScreen

    Private Sub frmSplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblTitolo.Text = My.Application.Info.Title
        lblVersione.Text = "Versione " & My.Application.Info.Version.ToString
    End Sub

End Class
