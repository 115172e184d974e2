''' <summary>
''' The main window: opens the database beside the program, looks for updates, and reaches the reports
''' through its menu.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' The single ? takes a LIKE pattern, as frmGetCod's RicercaDB mode supplies. IDKEY comes first
    ''' so that it becomes ValoreGetCod.
    ''' </summary>
    Private Const QueryRicette As String = "SELECT IDKEY, DESCRIZIONE FROM RICETTA WHERE DESCRIZIONE LIKE ? ORDER BY DESCRIZIONE"

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The database is expected in the dati folder under the program's startup folder.
        connectionDBPath(pwdDB, cn, Application.StartupPath & "\dati\NUTRI.accdb")
        ' A missing database engine shows frmACE from recordset.
        Dim rdr As OleDb.OleDbDataReader = recordset("SELECT IDKEY FROM RICETTA")
        ' The reader only probes the database and is closed at once; recordset may return Nothing.
        If rdr IsNot Nothing Then rdr.Close()
        GetUpdate(My.Settings.PATHUPDATE)
    End Sub

    ''' <summary>
    ''' The report is shown modally and disposed when it closes. Dati is passed only by reports
    ''' built from one recipe.
    ''' </summary>
    Private Sub MostraReport(ByVal Documento As String, Optional ByVal Dati As clsRicetta = Nothing)
        Dim Report As New frmRptNutri
        If Dati IsNot Nothing Then Report.Dati = Dati
        Report.Documento = Documento
        Report.ShowDialog(Me)
        Report.Dispose()
    End Sub

    Private Sub mnuEtichetta_Click(sender As Object, e As EventArgs) Handles mnuEtichetta.Click
        If openGetCod("Etichetta nutrizionale: ricetta", QueryRicette, cn) = DialogResult.OK Then
            Dim Ricetta As New clsRicetta
            ' ValoreGetCod holds the chosen row's first column, the recipe IDKEY.
            Ricetta.Carica(CInt(ValoreGetCod), cn)
            ' The recipe loaded once feeds both the HTML built by ViewWeb and the report's Dati.
            MostraReport(ViewWeb("Dichiarazione nutrizionale", Ricetta), Ricetta)
        End If
    End Sub

    Private Sub mnuRegistro_Click(sender As Object, e As EventArgs) Handles mnuRegistro.Click
        MostraReport(rptRegistroWeb("Registro allergeni"))
    End Sub

    Private Sub mnuRicettario_Click(sender As Object, e As EventArgs) Handles mnuRicettario.Click
        MostraReport(rptRicetteLabWeb("Ricettario di laboratorio"))
    End Sub

    Private Sub mnuScheda_Click(sender As Object, e As EventArgs) Handles mnuScheda.Click
        If openGetCod("Scheda di laboratorio: ricetta", QueryRicette, cn) = DialogResult.OK Then
            Dim Unita As String = InputBox("Unità di produzione:", "Scheda di laboratorio", "1 teglia")
            Dim Rapporto As String = InputBox("Rapporto sulle quantità della ricetta:", "Scheda di laboratorio", "1")
            ' An empty or non-numeric ratio, as when the box is cancelled, shows no report. The
            ' unit text is passed as typed.
            If IsNumeric(Rapporto) Then MostraReport(rptRicettaLabWeb(Unita, CInt(ValoreGetCod), CDbl(Rapporto)))
        End If
    End Sub

    Private Sub mnuEsci_Click(sender As Object, e As EventArgs) Handles mnuEsci.Click
        Me.Close()
    End Sub

End Class
