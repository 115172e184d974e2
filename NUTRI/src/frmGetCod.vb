''' <summary>
''' The lookup dialog that mNutri.openGetCod fills and shows. On OK the chosen row goes into mNutri's
''' ValoreGetCod, TestoGetCod, Testo2GetCod to Testo7GetCod and ValueGetCod, and into LwvItm.
''' </summary>
Public Class frmGetCod

    Public Property Descrizione As String = ""
    Public Property CN As OleDb.OleDbConnection
    Public Property Query As String = ""
    ''' <summary>
    ''' Initial text for the search box.
    ''' </summary>
    Public Property Valore As String = ""
    ''' <summary>
    ''' When True, every change to the search text re-runs Query, so Query needs exactly one ?
    ''' marker. When False, no parameter is added, so Query must have none.
    ''' </summary>
    Public Property RicercaDB As Boolean
    ''' <summary>
    ''' A value of -1 turns highlighting off. Otherwise this column index, with BCColore and
    ''' BCValore, goes to EvidenceBackColorToList after each load.
    ''' </summary>
    Public Property BCNCol As Integer = -1
    Public Property BCColore As Color
    Public Property BCValore As String = ""
    ''' <summary>
    ''' With this set, OK returns the checked rows through GetCodChechedListaTxT instead of the
    ''' selected row.
    ''' </summary>
    Public Property Cheked As Boolean
    Public Property FrmLink As Object
    Public Property LwvItm As ListViewItem
    ''' <summary>
    ''' When not empty, this is passed as the extra argument to CaricaLista.
    ''' </summary>
    Public Property CampoGruppo As String = ""

    ''' <summary>
    ''' Because the order starts Descending, the first column click sorts Ascending.
    ''' </summary>
    Private Ordine As SortOrder = SortOrder.Descending

    Private Sub frmGetCod_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Descrizione
        ' The owner is set only when FrmLink is actually a Form.
        If TypeOf FrmLink Is Form Then Me.Owner = CType(FrmLink, Form)
        lvwDati.CheckBoxes = Cheked
        ' The search box is shown only when FastFind equals "1".
        txtCerca.Visible = (FastFind = "1")
        ' A Valore fills the search box, whose TextChanged reads the list.
        txtCerca.Text = Valore
        ' With an empty Valore the search box cannot be relied on to raise TextChanged, so the
        ' list is loaded directly.
        If Valore = "" Then Carica()
    End Sub

    ''' <summary>
    ''' Reads Query on CN into the list; with RicercaDB its ? takes the typed text as a LIKE pattern.
    ''' </summary>
    Private Sub Carica()
        Dim comy As New OleDb.OleDbCommand(Query, CN)
        ' The % on both sides matches the typed text anywhere in the field. It is passed as a
        ' parameter, not joined into the SQL.
        If RicercaDB Then comy.Parameters.Add("Cerca", OleDb.OleDbType.VarWChar).Value = "%" & txtCerca.Text & "%"
        If CN.State = ConnectionState.Closed Then CN.Open()
        Dim rdr As OleDb.OleDbDataReader = comy.ExecuteReader()
        If CampoGruppo <> "" Then
            Util02Net.CaricaLista(lvwDati, rdr, True, Util02Net.NO_ICO, CampoGruppo)
        Else
            Util02Net.CaricaLista(lvwDati, rdr, True, Util02Net.NO_ICO)
        End If
        rdr.Close()
        comy.Dispose()
        If BCNCol >= 0 Then Util02Net.EvidenceBackColorToList(lvwDati, BCColore, BCNCol, BCValore)
        ' Selecting the first row lets OK work at once; with no selection OK does nothing.
        If lvwDati.Items.Count > 0 Then lvwDati.Items(0).Selected = True
    End Sub

    Private Sub txtCerca_TextChanged(sender As Object, e As EventArgs) Handles txtCerca.TextChanged
        If RicercaDB Then
            Carica()
        Else
            ' Without RicercaDB the list is loaded once and not filtered. Typing selects and
            ' scrolls to the first row whose first column starts with the text, ignoring case.
            If lvwDati.Items.Count = 0 Then Carica()
            For Each Riga As ListViewItem In lvwDati.Items
                If Riga.Text.StartsWith(txtCerca.Text, StringComparison.CurrentCultureIgnoreCase) Then
                    Riga.Selected = True
                    Riga.EnsureVisible()
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub lvwDati_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvwDati.ColumnClick
        ' Each click flips the order, whichever column was clicked.
        Ordine = IIf(Ordine = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
        lvwDati.ListViewItemSorter = New ListViewItemComparer(Ordine, e.Column)
    End Sub

    ''' <summary>
    ''' Double-clicking the list runs the same code as OK.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click, lvwDati.DoubleClick
        If Cheked Then
            ValoreGetCod = Util02Net.GetCodChechedListaTxT(lvwDati)
        Else
            ' With no selected row the dialog simply stays open.
            If lvwDati.SelectedItems.Count = 0 Then Exit Sub
            Dim Riga As ListViewItem = lvwDati.SelectedItems(0)
            Dim Colonne(Riga.SubItems.Count - 1) As String
            For i As Integer = 0 To Riga.SubItems.Count - 1
                Colonne(i) = Riga.SubItems(i).Text
            Next
            ' ValueGetCod gets every column, while the first eight columns also go to the named
            ' fields.
            ValueGetCod = Colonne
            ValoreGetCod = Colonna(Riga, 0)
            TestoGetCod = Colonna(Riga, 1)
            Testo2GetCod = Colonna(Riga, 2)
            Testo3GetCod = Colonna(Riga, 3)
            Testo4GetCod = Colonna(Riga, 4)
            Testo5GetCod = Colonna(Riga, 5)
            Testo6GetCod = Colonna(Riga, 6)
            Testo7GetCod = Colonna(Riga, 7)
            LwvItm = Riga
        End If
        ' Setting DialogResult closes the modal dialog and returns OK to ShowDialog.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Shared Function Colonna(ByVal Riga As ListViewItem, ByVal Indice As Integer) As String
        ' Missing columns give "", so rows with fewer than eight columns still work.
        If Indice < Riga.SubItems.Count Then Return Riga.SubItems(Indice).Text
        Return ""
    End Function

End Class
