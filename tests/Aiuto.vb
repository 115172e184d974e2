''' <summary>
''' What the tests share: databases made from the schema through the program's own calls, and the
''' answer to the windows that a job opens.
''' </summary>
Module Aiuto

    Public ReadOnly Schema As String = Path.Combine(Application.StartupPath, "dati", "NUTRI.sql")

    Public Function NuovaCartella() As String
        Dim Cartella As String = Path.Combine(Path.GetTempPath(), "nutri-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Cartella)
        Return Cartella
    End Function

    ''' <summary>
    ''' An empty database from the schema, then the statements given, through NUTRI's connectionDBPath and PutRec.
    ''' </summary>
    Public Function NuovoDb(ByVal Percorso As String, ParamArray Istruzioni() As String) As String
        File.WriteAllBytes(Percorso, New Byte() {})
        Esegui(Percorso, File.ReadAllText(Schema).Split(";"c).Concat(Istruzioni).ToArray)
        Return Percorso
    End Function

    Public Sub Esegui(ByVal Percorso As String, ParamArray Istruzioni() As String)
        Assert.True(NUTRI.mConny.connectionDBPath("", NUTRI.mConny.cnd, Percorso))
        For Each Istruzione As String In Istruzioni
            If Istruzione.Trim <> "" Then NUTRI.mNutri.PutRec(Istruzione, NUTRI.mConny.cnd)
        Next
        NUTRI.mConny.cnd.Close()
    End Sub

    Public Function Leggi(ByVal Percorso As String, ByVal Query As String) As String
        Assert.True(NUTRI.mConny.connectionDBPath("", NUTRI.mConny.cn, Percorso))
        Dim rdr = NUTRI.mNutri.recordset(Query)
        Dim Righe As New List(Of String)
        Do While rdr.Read()
            Righe.Add(String.Join("|", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) rdr(i).ToString)))
        Loop
        rdr.Close()
        NUTRI.mConny.cn.Close()
        Return String.Join(";", Righe)
    End Function

    ''' <summary>
    ''' Runs Azione; each window that it opens is handed to Risposta by a timer, which the modal loop runs.
    ''' Gives the titles of those windows.
    ''' </summary>
    Public Function ConFinestre(ByVal Azione As Action, ByVal Risposta As Action(Of Form)) As List(Of String)
        Dim Viste As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim Titoli As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If f.Visible AndAlso Not Viste.Contains(f) Then
                                       Viste.Add(f)
                                       Titoli.Add(f.Text)
                                       Risposta(f)
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            Azione()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return Titoli
    End Function

    ''' <summary>
    ''' Presses the window's button that gives Risultato (OK, Yes, Cancel...).
    ''' </summary>
    Public Sub Premi(ByVal f As Form, ByVal Risultato As DialogResult)
        For Each b As Button In Pulsanti(f)
            If b.DialogResult = Risultato Then b.PerformClick() : Exit Sub
        Next
        f.DialogResult = Risultato
    End Sub

    Private Function Pulsanti(ByVal c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(Function(x) Pulsanti(x)))
    End Function

End Module
