''' <summary>
''' Says which version mUpdate.GetUpdate found on the update site: "Aggiorna" closes it with OK, "Annulla" with Cancel.
''' </summary>
Public Class frmUpdate

    Public Property Versione As String = ""

    Private Sub frmUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblVersione.Text = "È disponibile la versione " & Versione & " di " & Application.ProductName & " (installata: " & Application.ProductVersion & ")." & vbNewLine & "Aggiornare ora?"
    End Sub

End Class
