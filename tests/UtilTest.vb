Imports System.Drawing.Printing

''' <summary>
''' The shared calls of NUTRI's modules and classes that the jobs rest on.
''' </summary>
Public Class UtilTest

    ''' <summary>
    ''' The first cell becomes the item's text and the rest become sub-items.
    ''' </summary>
    Private Shared Function Riga(ParamArray Celle() As String) As ListViewItem
        Return New ListViewItem(Celle)
    End Function

    <Fact>
    Public Sub ItemComparerByTextNumberAndDate()
        Dim a As ListViewItem = Riga("b", "10", "02/01/2020", "x")
        Dim b As ListViewItem = Riga("a", "9", "01/02/2020", "1")
        ' The last argument picks the type: T text, N number, D date. Ascending gives "b" after
        ' "a", and Descending reverses the sign.
        Assert.True(New NUTRI.ListViewItemComparer(SortOrder.Ascending, 0, "T"c).Compare(a, b) > 0)
        Assert.True(New NUTRI.ListViewItemComparer(SortOrder.Descending, 0, "T"c).Compare(a, b) < 0)
        ' 10 > 9 as numbers; 2 January < 1 February as Italian dates
        Assert.True(New NUTRI.ListViewItemComparer(SortOrder.Ascending, 1, "N"c).Compare(a, b) > 0)
        Assert.True(New NUTRI.ListViewItemComparer(SortOrder.Descending, 1, "N"c).Compare(a, b) < 0)
        Assert.True(New NUTRI.ListViewItemComparer(SortOrder.Ascending, 2, "D"c).Compare(a, b) < 0)
        ' a cell that doesn't convert makes the rows equal, in both orders
        Assert.Equal(0, New NUTRI.ListViewItemComparer(SortOrder.Ascending, 3, "N"c).Compare(a, b))
        Assert.Equal(0, New NUTRI.ListViewItemComparer(SortOrder.Descending, 3, "D"c).Compare(a, b))
        ' a column past the row's cells falls back to the first
        Assert.True(New NUTRI.ListViewItemComparer(SortOrder.Ascending, 9, "T"c).Compare(a, b) > 0)
    End Sub

    <Fact>
    Public Sub ColumnSorterByNumberDateAndText()
        ' The sorter takes no type; it works one out from the cells. Column 1 gives 10 > 9, which
        ' proves a numeric comparison, since as text "10" < "9".
        Dim s As New NUTRI.ListViewColumnSorter With {.SortColumn = 1, .Order = SortOrder.Ascending}
        Dim a As ListViewItem = Riga("b", "10", "02/01/2020")
        Dim b As ListViewItem = Riga("a", "9", "01/02/2020")
        Assert.True(s.Compare(a, b) > 0)
        s.SortColumn = 2
        ' As text, "02/01/2020" would come after "01/02/2020", so a negative result shows the
        ' cells are read as day/month dates.
        Assert.True(s.Compare(a, b) < 0)
        s.SortColumn = 0
        Assert.True(s.Compare(a, b) > 0)
        s.Order = SortOrder.Descending
        Assert.True(s.Compare(a, b) < 0)
        s.Order = SortOrder.None
        ' Order None makes every pair compare equal.
        Assert.Equal(0, s.Compare(a, b))
        ' a date against a text that isn't one: compared as text, either way round
        s.Order = SortOrder.Ascending
        s.SortColumn = 2
        ' As text, "0" sorts before "m", so the date cell comes first.
        Assert.True(s.Compare(a, Riga("a", "9", "mai")) < 0)
        Assert.True(s.Compare(Riga("a", "9", "mai"), a) > 0)
    End Sub

    <Fact>
    Public Sub ListViewPrintPrintsGroupsOverPagesToThePrinter()
        Dim Lista As New ListView With {.View = View.Details, .ShowGroups = True}
        Lista.Columns.Add("Codice", 80)
        Lista.Columns.Add("Descrizione", 250)
        Lista.Columns.Add("Importo", 80, HorizontalAlignment.Right)
        Lista.Groups.Add("G1", "Primo gruppo")
        Lista.Groups.Add("G2", "Secondo gruppo")
        For i As Integer = 1 To 120
            ' Sixty rows in each group give enough rows for more than one page.
            Lista.Items.Add(Riga(i.ToString, "Articolo " & i, (i * 1.5).ToString("N2"))).Group = Lista.Groups(If(i <= 60, 0, 1))
        Next
        Dim Cartella As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "PDF")
        ' Counts the PDFs already there, so only a new file counts as this job's output.
        Dim Prima As Integer = If(Directory.Exists(Cartella), Directory.GetFiles(Cartella, "*.pdf").Length, 0)
        Dim Stampa As New NUTRI.ListViewPrint(Lista) With {.Title = "Elenco articoli", .SubTitle = "Prova", .TitlePiePage = "NUTRI", .DocumentName = "ElencoArticoli"}
        ' StandardPrintController prints with no progress window.
        Stampa.PrintController = New StandardPrintController
        Dim Pagine As Integer = 0
        ' The handler counts each page that PrintPage raises.
        AddHandler Stampa.PrintPage, Sub(o, e) Pagine += 1

        ' No window is expected; Premi only runs if one appears.
        Assert.Empty(ConFinestre(Sub() Stampa.Print(), Sub(f) Premi(f, DialogResult.OK)))

        Assert.True(Pagine >= 2)
        ' CurrentRow ends at the item count, so every row was printed.
        Assert.Equal(120, Stampa.CurrentRow)
        Dim Fine As Date = Now.AddSeconds(30)
        ' Waits up to 30 seconds, checking every 250 ms, for a new PDF to appear in the folder.
        Do While Now < Fine AndAlso Not (Directory.Exists(Cartella) AndAlso Directory.GetFiles(Cartella, "*.pdf").Length > Prima)
            Threading.Thread.Sleep(250)
        Loop
        Assert.True(Directory.GetFiles(Cartella, "*.pdf").Length > Prima)
    End Sub

    <Fact>
    Public Sub ListViewPrintOfAWideListWithNoGroupTurnsEveryPage()
        ' groups shown, as a ListView has them by default, but none given; columns wider than a portrait page
        Dim Lista As New ListView With {.View = View.Details}
        ' The columns total 300 + 600 = 900, which is wider than a portrait page.
        Lista.Columns.Add("Codice", 300)
        Lista.Columns.Add("Descrizione", 600)
        For i As Integer = 1 To 80
            Lista.Items.Add(Riga(i.ToString, "Articolo " & i))
        Next
        Dim Stampa As New NUTRI.ListViewPrint(Lista) With {.Title = "Elenco articoli"}
        ' PreviewPrintController renders pages without sending them to a printer.
        Stampa.PrintController = New PreviewPrintController
        Dim Orizzontali As New List(Of Boolean)
        AddHandler Stampa.PrintPage, Sub(o, e) Orizzontali.Add(e.PageSettings.Landscape)

        Assert.Empty(ConFinestre(Sub() Stampa.Print(), Sub(f) Premi(f, DialogResult.OK)))

        Assert.Equal(80, Stampa.CurrentRow)
        Assert.True(Orizzontali.Count >= 2)
        ' Every page raised is landscape.
        Assert.DoesNotContain(False, Orizzontali)
    End Sub

    Private Function DbLista() As String
        Dim Db As String = NuovoDb(Path.Combine(NuovaCartella(), "NUTRI.accdb"),
            "INSERT INTO RICETTA VALUES (1, 'Frollini', 40)", "INSERT INTO RICETTA VALUES (2, 'Crostata', NULL)", "INSERT INTO RICETTA VALUES (3, 'Biscotti', 20)",
            "INSERT INTO PARAMETRI VALUES ('B', 'Forno')", "INSERT INTO PARAMETRI VALUES ('A', 'Teglia')", "INSERT INTO PARAMETRI VALUES ('A', 'Stampo')")
        ' This database is opened with an empty password, unlike the one built in NutriTest.
        Assert.True(NUTRI.mConny.connectionDBPath("", NUTRI.mConny.cn, Db))
        Return Db
    End Function

    <Fact>
    Public Sub LoadersFillTagRowsAndGroups()
        DbLista()
        Using Lista As New ListView With {.View = View.Details}
            ' The first field goes into each item's Tag and gets no column. The remaining fields
            ' become columns, with DESCRIZIONE as the item's text.
            NUTRI.Util02Net.CaricaListaTag(Lista, NUTRI.mNutri.recordset("SELECT IDKEY, DESCRIZIONE, PESOPORZIONE FROM RICETTA ORDER BY IDKEY"), True, -1)
            Assert.Equal({"DESCRIZIONE", "PESOPORZIONE"}, Lista.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
            Assert.Equal({"Frollini", "1", "40"}, {Lista.Items(0).Text, Lista.Items(0).Tag.ToString, Lista.Items(0).SubItems(1).Text})
            ' Crostata's NULL PESOPORZIONE shows as "".
            Assert.Equal("", Lista.Items(1).SubItems(1).Text)

            ' rows are added after those there; with ChkEsist a row whose key is already named is left out
            Lista.Items(0).Name = "3"
            ' Here the first field becomes the item's text. Key 2 is added, while key 3 is skipped
            ' because item 0 is already named "3".
            NUTRI.Util02Net.CaricaListaAdd(Lista, NUTRI.mNutri.recordset("SELECT IDKEY, DESCRIZIONE FROM RICETTA WHERE IDKEY > 1 ORDER BY IDKEY"), -1, True)
            Assert.Equal({"Frollini", "Crostata", "Biscotti", "2"}, Lista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            ' and so is a row that an earlier call added
            NUTRI.Util02Net.CaricaListaAdd(Lista, NUTRI.mNutri.recordset("SELECT IDKEY, DESCRIZIONE FROM RICETTA WHERE IDKEY = 2"), -1, True)
            Assert.Equal(4, Lista.Items.Count)
            ' Without ChkEsist, key 3 is added even though its name is taken.
            NUTRI.Util02Net.CaricaListaAdd(Lista, NUTRI.mNutri.recordset("SELECT IDKEY, DESCRIZIONE FROM RICETTA WHERE IDKEY = 3"), -1)
            Assert.Equal("3", Lista.Items(4).Text)
            Assert.Equal("Biscotti", Lista.Items(4).SubItems(1).Text)
        End Using

        Using Lista As New ListView With {.View = View.Details}
            ' Rows are grouped by CAMPO under headers prefixed with "Campo ". CAMPO gets no column
            ' and no sub-item, and group A comes first although the B row was inserted first.
            NUTRI.Util02Net.CaricaLista(Lista, NUTRI.mNutri.recordset("SELECT VALORI, CAMPO FROM PARAMETRI"), True, -1, "CAMPO", "Campo ", "", True)
            Assert.Equal({"VALORI"}, Lista.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
            Assert.Equal({"Campo A", "Campo B"}, Lista.Groups.Cast(Of ListViewGroup).Select(Function(g) g.Header))
            Assert.Equal({"Teglia", "Stampo"}, Lista.Groups("A").Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal(1, Lista.Items(0).SubItems.Count)
        End Using

        ' not Dinamico: the columns that the list has stay, and the rows fill them
        Using Lista As New ListView With {.View = View.Details}
            Lista.Columns.Add("Codice")
            Lista.Columns.Add("Nome")
            ' The argument "DESCRIZIONE" is used as the items' tooltip field.
            NUTRI.Util02Net.CaricaLista(Lista, NUTRI.mNutri.recordset("SELECT IDKEY, DESCRIZIONE FROM RICETTA ORDER BY IDKEY"), False, "DESCRIZIONE", -1)
            Assert.Equal({"1", "Frollini"}, {Lista.Items(0).Text, Lista.Items(0).SubItems(1).Text})
            Assert.Equal("Frollini", Lista.Items(0).ToolTipText)
            NUTRI.Util02Net.CaricaListaTag(Lista, NUTRI.mNutri.recordset("SELECT IDKEY, DESCRIZIONE FROM RICETTA ORDER BY IDKEY"), False, -1)
            Assert.Equal({"Frollini", "1"}, {Lista.Items(0).Text, Lista.Items(0).Tag.ToString})
            ' Rows are grouped by CAMPO while the list keeps its existing columns. Forno, the
            ' first row, lands in group B.
            NUTRI.Util02Net.CaricaLista(Lista, NUTRI.mNutri.recordset("SELECT VALORI, CAMPO FROM PARAMETRI ORDER BY VALORI"), False, -1, "CAMPO")
            Assert.Equal({"Forno", "Stampo", "Teglia"}, Lista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal("B", Lista.Items(0).Group.Name)
            Assert.Equal({"Codice", "Nome"}, Lista.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ParametersForCombos()
        DbLista()
        Using f As New Form, c1 As New ComboBox, c2 As New ComboBox, c3 As New ComboBox, c4 As New ComboBox
            f.Controls.AddRange({c1, c2, c3, c4})
            NUTRI.Util02Net.GetParametro(c1, "RICETTA")
            Assert.Equal({"Biscotti", "Crostata", "Frollini"}, c1.Items.Cast(Of Object).Select(Function(x) x.ToString))
            ' Items are sorted by description, and the first one, Biscotti, has key 3. This loader
            ' returns the key as text, whereas GetCombo returned a number.
            Assert.Equal("3", c1.SelectedValue)
            ' The third argument is a filter on the table: only Frollini, at 40, is above 30.
            NUTRI.Util02Net.GetParametro(c2, "RICETTA", "PESOPORZIONE > 30")
            Assert.Equal({"Frollini"}, c2.Items.Cast(Of Object).Select(Function(x) x.ToString))
            ' The extra entry "Tutte" goes first and carries the value "".
            NUTRI.Util02Net.GetParametroSql(c3, "SELECT IDKEY, DESCRIZIONE FROM RICETTA WHERE IDKEY = 2", "Tutte")
            Assert.Equal({"Tutte", "Crostata"}, c3.Items.Cast(Of Object).Select(Function(x) x.ToString))
            Assert.Equal("", c3.SelectedValue)
            ' Each Parametro gives a display text and a value, and the value keeps its integer
            ' type.
            NUTRI.Util02Net.GetParametro(c4, New ArrayList From {New NUTRI.Util01Net.Parametro("Uno", 1), New NUTRI.Util01Net.Parametro("Due", 2)})
            c4.SelectedIndex = 1
            Assert.Equal(2, c4.SelectedValue)
            ' an empty list leaves the combo as it was
            NUTRI.Util02Net.GetParametro(c4, New ArrayList)
            Assert.Equal(2, c4.Items.Count)
        End Using
    End Sub

    Private Shared Function ListaImporti() As ListView
        Dim Lista As New ListView With {.View = View.Details}
        Lista.Columns.Add("Codice")
        Lista.Columns.Add("Importo")
        ' Amounts use a comma for decimals. "x" is not a number, and the third code holds a line
        ' break.
        Lista.Items.Add(Riga("A", "1234,5"))
        Lista.Items.Add(Riga("B", "x"))
        Lista.Items.Add(Riga("C" & vbCrLf & "D", "10"))
        Return Lista
    End Function

    <Fact>
    Public Sub ListTotalsExportAndFormat()
        Dim Lista As ListView = ListaImporti()
        ' "x" is skipped: 1234.5 + 10 = 1244.5.
        Assert.Equal(1244.5D, NUTRI.Util02Net.TotImpLista(Lista, 1))
        Lista.Items(1).SubItems(1).Text = "7"
        ' With "7", the largest value is still 1234.5.
        Assert.Equal(1234.5D, NUTRI.Util02Net.MaxValueLista(Lista, 1))

        ' The output is semicolon-separated, with the header first. The ProgressBar overload keeps
        ' a line break inside a cell as it is.
        Assert.Equal("Codice;Importo" & vbCrLf & "A;1234,5" & vbCrLf & "B;7" & vbCrLf & "C" & vbCrLf & "D;10" & vbCrLf, NUTRI.Util02Net.EsportLista(Lista, New ProgressBar))
        ' The ToolStripProgressBar overload turns that line break into a space.
        Assert.Equal("Codice;Importo" & vbCrLf & "A;1234,5" & vbCrLf & "B;7" & vbCrLf & "C D;10" & vbCrLf, NUTRI.Util02Net.EsportLista(Lista, New ToolStripProgressBar))

        Lista.Items(1).SubItems(1).Text = ""
        ' Amounts are formatted as N2 with a dot for thousands, an empty cell becomes "0,00", and
        ' the column is right-aligned.
        NUTRI.Util02Net.FormattaImpOnList(1, Lista)
        Assert.Equal({"1.234,50", "0,00", "10,00"}, Lista.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
        Assert.Equal(HorizontalAlignment.Right, Lista.Columns(1).TextAlign)
        ' back to the form kept in the database, the last column included
        NUTRI.Util02Net.ConveritiImpDBOnList(1, Lista)
        ' The stored form drops the thousands dot and trailing zeros, and the column goes back to
        ' left alignment.
        Assert.Equal({"1234,5", "0", "10"}, Lista.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
        Assert.Equal(HorizontalAlignment.Left, Lista.Columns(1).TextAlign)
    End Sub

    <Fact>
    Public Sub DatesAndAmountsInItalian()
        ' The date is read as year, month, day.
        Assert.Equal(New Date(2002, 2, 1), NUTRI.Util02Net.CYMDTODATE("20020201"))
        ' A string too short to hold a full date gives Nothing, the default Date.
        Assert.Equal(Nothing, NUTRI.Util02Net.CYMDTODATE("2002"))
        Assert.Equal("20020201", NUTRI.Util02Net.CDATETOYMD("01/02/2002"))
        ' The integer part is spelled out in Italian capitals, followed by "/" and the cents as
        ' two digits.
        Assert.Equal("DUEMILATRECENTOQUARANTACINQUE/67", NUTRI.Util02Net.ImpToLet(2345.67))
        Assert.Equal("TREMILA/00", NUTRI.Util02Net.ImpToLet(3000))
        Assert.Equal("MILLE/25", NUTRI.Util02Net.ImpToLet(1000.25))
        ' A zero integer part spells as nothing, leaving only the cents.
        Assert.Equal("/05", NUTRI.Util02Net.ImpToLet(0.05))
    End Sub

    <Fact>
    Public Sub SerialActivationAndPercentages()
        Assert.Equal("6912-4444-11502", NUTRI.Win32Wrapper.GetSerialActivation("12345678"))
        ' The optional second argument changes only the last group.
        Assert.Equal("6912-4444-11506", NUTRI.Win32Wrapper.GetSerialActivation("12345678", "4"))
        ' An empty serial gives an empty activation code.
        Assert.Equal("", NUTRI.Win32Wrapper.GetSerialActivation(""))
        ' 50 of 200 is 25 %. A zero base gives 0 instead of dividing by zero.
        Assert.Equal(25, NUTRI.mNutri.CalcolaPerc(200, 50))
        Assert.Equal(0, NUTRI.mNutri.CalcolaPerc(0, 50))
        ' Markup over cost: (15 − 10) / 10 = 50 %. A zero cost gives 0.
        Assert.Equal(50, NUTRI.mNutri.CalcolaRicarico(15, 10))
        Assert.Equal(0, NUTRI.mNutri.CalcolaRicarico(15, 0))
    End Sub

    <Fact>
    Public Sub VolumeInformationOfThisMachine()
        Dim Radice As String() = NUTRI.Win32Wrapper.GetInformations("/")
        Assert.NotEqual("", Radice(0))
        Assert.Equal(Radice(0), NUTRI.Win32Wrapper.GetVolumeName("/"))
        ' Entry 1 must equal the filesystem type of the last /proc/mounts line for "/", since a
        ' later mount on the same point covers the earlier ones.
        Assert.Equal(File.ReadAllLines("/proc/mounts").Select(Function(r) r.Split(" "c)).Last(Function(c) c(1) = "/")(2), Radice(1))
        Assert.NotEqual("0", Radice(2))
        Assert.Equal("255", Radice(3))
        ' A path that does not exist gives five empty strings rather than an error.
        Assert.Equal({"", "", "", "", ""}, NUTRI.Win32Wrapper.GetInformations("/non/esiste"))
        Assert.Equal(CUInt(NUTRI.Win32Wrapper.DRIVE_NO_ROOT_DIR), NUTRI.Win32Wrapper.GetDriveType("/non/esiste"))
        ' /dev/shm is reported as a RAM disk.
        Assert.Equal(CUInt(NUTRI.Win32Wrapper.DRIVE_RAMDISK), NUTRI.Win32Wrapper.GetDriveType("/dev/shm"))
    End Sub

    <Fact>
    Public Sub NutriSettingsFillEmptyPathsWithTheDefaultFolders()
        Dim Percorso As String = Path.Combine(NuovaCartella(), "settings.xml")
        File.WriteAllText(Percorso, "<Settings><SistemaUtente><Versione>1</Versione><CartellaDocumenti /><CartellaImmagini>img</CartellaImmagini>" &
                          "<CartellaSpool /><CartellaPlugins /></SistemaUtente></Settings>")
        Dim s As New NUTRI.TreoSettings
        Assert.Equal(NUTRI.ResponsIOXml.FileOK, s.GetInfoXml(Percorso))
        ' An empty CartellaDocumenti falls back to a DATI folder under the program's folder.
        Assert.Equal(Application.StartupPath & "\DATI", s.PathDocumenti)
        Assert.Equal("img", s.PathImmagini)
        ' A missing CartellaFincati falls back to FINCATI under the program's folder.
        Assert.Equal(Application.StartupPath & "\FINCATI", s.PathFincati)
        ' The default spool and plugins folders exist once GetInfoXml has run.
        Assert.True(Directory.Exists(s.PathSpool))
        Assert.True(Directory.Exists(s.PathPlugins))
    End Sub

End Class
