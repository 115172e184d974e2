Imports System.Net
Imports System.Threading.Tasks

''' <summary>
''' NUTRI's jobs through its own code, on a database made from the schema.
''' </summary>
Public Class NutriTest

    ' Farina 300 g (400 kcal, no salt) and Burro 100 g (800 kcal, 6 g salt, allergen): per 100 g of recipe
    ' 500 kcal and 1.5 g salt.
    Private Function DbRicette() As String
        ' Each recipe's values are worked per 100 g of its total weight. For Frollini that is
        ' Farina 300 g × 400 kcal/100 g = 1200 kcal, plus Burro 100 g × 800 = 800 kcal, giving
        ' 2000 kcal over 400 g, which is 500. Salt is 0 + 100 g × 6 g/100 g = 6 g over 400 g,
        ' which is 1.5. Burro's third column is the 1 that marks it as an allergen.
        Dim Db As String = NuovoDb(Path.Combine(NuovaCartella(), "NUTRI.accdb"),
            "INSERT INTO VALNUTRI VALUES (1, 'Farina', 0, 1600, 400, 1, 0.2, 80, 2, 3, 10, 0)",
            "INSERT INTO VALNUTRI VALUES (2, 'Burro', 1, 3200, 800, 80, 50, 1, 1, 0, 1, 6)",
            "INSERT INTO RICETTA VALUES (1, 'Frollini', 40)", "INSERT INTO RICETTA VALUES (2, 'Crostata', 90)",
            "INSERT INTO INGREDIENTI VALUES (1, 2, 100)", "INSERT INTO INGREDIENTI VALUES (1, 1, 300)",
            "INSERT INTO INGREDIENTI VALUES (2, 1, 250)")
        ' Every test that needs the database calls this first, because all the NUTRI calls below
        ' work on the shared connection mConny.cn, now pointed at a fresh file opened with
        ' mNutri.pwdDB.
        Assert.True(NUTRI.mConny.connectionDBPath(NUTRI.mNutri.pwdDB, NUTRI.mConny.cn, Db))
        Return Db
    End Function

    <Fact>
    Public Sub LabelOfARecipe()
        DbRicette()
        Dim Ricetta As New NUTRI.clsRicetta
        Ricetta.Carica(1, NUTRI.mConny.cn)

        Assert.Equal("Frollini", Ricetta.Nome)
        ' Farina is listed first even though Burro's row was inserted first, and Burro is the only
        ' ingredient wrapped in bold.
        Assert.Equal("Farina, <B>Burro</B>", Ricetta.Ingredienti)
        ' The last argument is the precision: the values must agree to 6 decimal places.
        Assert.Equal(500, Ricetta.Totale.Energia_Kcal, 6)
        Assert.Equal(1.5, Ricetta.Totale.Sale, 6)
        Dim Pagina As String = NUTRI.mNutri.ViewWeb("Dichiarazione nutrizionale", Ricetta)
        Assert.Contains("500 Kcal", Pagina)
        ' % RI of ValoriMedi: 500 of 2000 kcal, 1.5 of 6 g salt; a portion of 40 g holds 200 kcal
        Assert.Contains("25 % </td>", Pagina)
        ' Numbers on the page use the Italian decimal comma.
        Assert.Contains("1,5 g</td>", Pagina)
        ' The portion column is 40 g × 500 kcal / 100 g = 200 kcal.
        Assert.Contains("200 Kcal", Pagina)
        Assert.Contains("40 g **", Pagina)
    End Sub

    <Fact>
    Public Sub ReportsAndDetailPage()
        DbRicette()
        Dim Registro As String = NUTRI.mNutri.rptRegistroWeb("Registro allergeni")
        ' Crostata's heading must come before Frollini's. After each heading come its ingredients
        ' joined by " - ", with the allergen in bold.
        Assert.Matches("Crostata</h1>.*Farina - .*Frollini</h1>.*Farina - <B>Burro</B> - ", Registro)

        Dim Ricettario As String = NUTRI.mNutri.rptRicetteLabWeb("Ricettario")
        ' Lines go 300 g before 100 g, and the allergen's whole paragraph is bold.
        Assert.Contains("<p>300 g. Farina</p><p><B>100 g. Burro</B></p>", Ricettario)

        ' Recipe 1 is scaled by 4, so Farina becomes 300 × 4 = 1200 g. It is printed both in
        ' kilograms with two decimals and in grams with a dot for thousands.
        Dim Scheda As String = NUTRI.mNutri.rptRicettaLabWeb("teglia", 1, 4)
        Assert.Contains("Unità: teglia", Scheda)
        Assert.Contains("1,20 Kg. (1.200,00 g. ) Farina", Scheda)
        Assert.DoesNotContain("Crostata", Scheda)
        ' An IDKEY with no recipe gives an empty page rather than an error.
        Assert.Equal("", NUTRI.mNutri.rptRicettaLabWeb("teglia", 99, 1))

        Dim Riga As New ListViewItem("Frollini")
        Riga.SubItems(0).Name = "DESCRIZIONE"
        ' The row's sub-item name becomes a field label. The query rows then follow as a table,
        ' where ORDER BY QTA puts Burro (IDING 2, 100 g) first.
        Dim Dettaglio As String = NUTRI.mNutri.ViewWeb("Ricetta", Riga, "SELECT IDING, QTA FROM INGREDIENTI WHERE IDRIC = 1 ORDER BY QTA")
        Assert.Contains("<b>DESCRIZIONE:</b></td>", Dettaglio)
        ' The header cells are the query's field names, and the numeric cells are right-aligned.
        Assert.Contains("<tr><td><b>IDING</b></td><td><b>QTA</b></td></tr><tr><td  align=""right"">2</td><td  align=""right"">100</td></tr>", Dettaglio)
    End Sub

    <Fact>
    Public Sub DataCalls()
        Dim Db As String = DbRicette()
        Dim cn = NUTRI.mConny.cn
        ' The new id is one past the largest existing key: keys 1 and 2 give 3.
        Assert.Equal(3L, NUTRI.mNutri.GetNewId("RICETTA", "IDKEY", cn))
        ' PARAMETRI is empty in this database, so a filter that finds no row starts numbering at
        ' 1.
        Assert.Equal(1L, NUTRI.mNutri.GetNewId("PARAMETRI", "VALORI", "WHERE CAMPO = 'X'", cn))
        Assert.True(NUTRI.mNutri.PutRec("UPDATE RICETTA SET PESOPORZIONE = 50 WHERE IDKEY = 1", cn))
        ' PutRec reports False when the UPDATE touches no row, not only when it fails.
        Assert.False(NUTRI.mNutri.PutRec("UPDATE RICETTA SET PESOPORZIONE = 50 WHERE IDKEY = 9", cn))
        ' The number comes back as text, and an absent row gives "".
        Assert.Equal("50", NUTRI.mNutri.GetValue("RICETTA", "PESOPORZIONE", "WHERE IDKEY = 1", cn))
        Assert.Equal("", NUTRI.mNutri.GetValue("RICETTA", "PESOPORZIONE", "WHERE IDKEY = 9", cn))
        ' a field that isn't there: its message, nothing, and the connection closed again as it was
        cn.Close()
        ' Starting from "x" proves that GetValue itself writes "" on the failing field.
        Dim Valore As String = "x"
        Assert.Equal({"Errore!"}, ConFinestre(Sub() Valore = NUTRI.mNutri.GetValue("RICETTA", "PESO", "", cn), Sub(f) Premi(f, DialogResult.OK)))
        Assert.Equal("", Valore)
        Assert.Equal(ConnectionState.Closed, cn.State)
        ' cn is still closed here, so ExistRec has to open it itself.
        Assert.True(NUTRI.Util02Net.ExistRec("SELECT * FROM RICETTA WHERE IDKEY = 2", cn))

        ' The form gives the combo a BindingContext; without one, a data-bound combo shows no
        ' items.
        Using Combo As New ComboBox, f As New Form
            f.Controls.Add(Combo)
            NUTRI.mNutri.GetCombo(Combo, "SELECT IDKEY, DESCRIZIONE FROM RICETTA ORDER BY DESCRIZIONE")
            Assert.Equal({"Crostata", "Frollini"}, Combo.Items.Cast(Of Object).Select(Function(x) x.ToString))
            ' The first item after sorting is Crostata, so its IDKEY 2 is the selected value.
            Assert.Equal(2, CInt(Combo.SelectedValue))
        End Using

        Using Lista As New ListView With {.View = View.Details}
            ' Dynamic mode builds the columns from the fields: the numeric IDKEY column is
            ' right-aligned and the text column left-aligned. The NULL field becomes an empty
            ' sub-item, and each sub-item is named after its field.
            NUTRI.Util02Net.CaricaLista(Lista, NUTRI.mNutri.recordset("SELECT IDKEY, DESCRIZIONE, NULL AS VUOTO FROM RICETTA ORDER BY IDKEY"), True, -1)
            Assert.Equal({HorizontalAlignment.Right, HorizontalAlignment.Left}, {Lista.Columns(0).TextAlign, Lista.Columns(1).TextAlign})
            Assert.Equal({"1", "Frollini", ""}, Lista.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            Assert.Equal("DESCRIZIONE", Lista.Items(1).SubItems(1).Name)
        End Using

        Assert.True(NUTRI.mNutri.DelRec("INGREDIENTI", "IDRIC", 2, cn))
        ' Once the rows are gone, a second delete finds nothing and returns False.
        Assert.False(NUTRI.mNutri.DelRec("INGREDIENTI", "IDRIC", 2, cn))
        ' This overload takes a whole WHERE condition instead of a field and a value.
        Assert.True(NUTRI.mNutri.DelRec("RICETTA", "DESCRIZIONE = 'Crostata'", cn))
        Assert.False(NUTRI.Util02Net.ExistRec("SELECT * FROM RICETTA WHERE IDKEY = 2", cn))
    End Sub

    <Fact>
    Public Sub LookupDialogGivesTheRowOnOkAndNothingOnCancel()
        DbRicette()
        ' The ? parameter is filled from the dialog's search box.
        Const Query As String = "SELECT IDKEY, DESCRIZIONE, PESOPORZIONE FROM RICETTA WHERE DESCRIZIONE LIKE ? ORDER BY DESCRIZIONE"
        ' Clearing the shared result first means only this dialog can set it.
        NUTRI.mNutri.ValoreGetCod = ""
        Dim Esito As DialogResult
        Dim Titoli = ConFinestre(Sub() Esito = NUTRI.mNutri.openGetCod("Ricette", Query, NUTRI.mConny.cn),
                                 Sub(f)
                                     Dim g = CType(f, NUTRI.frmGetCod)
                                     ' With the search box still empty, both recipes are listed.
                                     Assert.Equal(2, g.lvwDati.Items.Count)
                                     ' Typing filters the list at once, and lowercase "froll"
                                     ' still finds "Frollini".
                                     g.txtCerca.Text = "froll"
                                     Assert.Equal(1, g.lvwDati.Items.Count)
                                     g.btnOK.PerformClick()
                                 End Sub)
        Assert.Equal({"Ricette"}, Titoli)
        Assert.Equal(DialogResult.OK, Esito)
        ' The chosen row's columns fill the Valore, Testo and Testo2 results in order. Testo3
        ' stays "" because the query has only three columns.
        Assert.Equal({"1", "Frollini", "40", ""}, {NUTRI.mNutri.ValoreGetCod, NUTRI.mNutri.TestoGetCod, NUTRI.mNutri.Testo2GetCod, NUTRI.mNutri.Testo3GetCod})
        ' ValueGetCod holds the same row as an array, one entry per column.
        Assert.Equal({"1", "Frollini", "40"}, NUTRI.mNutri.ValueGetCod)

        NUTRI.mNutri.ValoreGetCod = ""
        ConFinestre(Sub() Esito = NUTRI.mNutri.openGetCod("Ricette", Query, NUTRI.mConny.cn), Sub(f) Premi(f, DialogResult.Cancel))
        Assert.Equal(DialogResult.Cancel, Esito)
        ' Cancel leaves the cleared result untouched.
        Assert.Equal("", NUTRI.mNutri.ValoreGetCod)
    End Sub

    <Fact>
    Public Sub UpdateCheckShowsANewerVersion()
        ' A random port makes a clash with another listener less likely.
        Dim Porta As Integer = New Random().Next(20000, 30000)
        Dim Offerta As String = "9.0.0.0"
        Dim Server As New HttpListener
        Server.Prefixes.Add("http://localhost:" & Porta & "/")
        Server.Start()
        ' The listener answers /Versione.txt with Offerta and every other path with the line
        ' "11111". GetContext throws once Server.Stop runs, which ends the loop through the empty
        ' Catch.
        Dim Servizio = Task.Run(Sub()
                                    Try
                                        Do
                                            Dim c = Server.GetContext()
                                            Dim Testo As Byte() = Text.Encoding.ASCII.GetBytes(If(c.Request.Url.AbsolutePath = "/Versione.txt", Offerta, "11111" & vbCrLf))
                                            c.Response.OutputStream.Write(Testo, 0, Testo.Length)
                                            c.Response.Close()
                                        Loop
                                    Catch ex As Exception
                                    End Try
                                End Sub)
        Try
            Dim Versione As String = ""
            ' A serial that differs from the served "11111".
            NUTRI.mNutri.Seriale = "22222"
            Dim Titoli = ConFinestre(Sub() NUTRI.mUpdate.GetUpdate("http://localhost:" & Porta),
                                     Sub(f)
                                         ' The version label is read before Cancel closes the
                                         ' window.
                                         Versione = CType(f, NUTRI.frmUpdate).lblVersione.Text
                                         Premi(f, DialogResult.Cancel)
                                     End Sub)
            Assert.Equal({"Aggiornamento disponibile"}, Titoli)
            Assert.Contains("9.0.0.0", Versione)

            ' the version installed, 1.0.0.0, in a file that ends with its line: no update
            Offerta = "1.0.0.0" & vbCrLf
            Assert.Empty(ConFinestre(Sub() NUTRI.mUpdate.GetUpdate("http://localhost:" & Porta), Sub(f) Premi(f, DialogResult.Cancel)))

            ' a serial in BlackList.txt gets no update
            NUTRI.mNutri.Seriale = "11111"
            Assert.Empty(ConFinestre(Sub() NUTRI.mUpdate.GetUpdate("http://localhost:" & Porta), Sub(f) Premi(f, DialogResult.Cancel)))
        Finally
            ' Seriale is shared state, so it is reset for other tests, and stopping the listener
            ' ends the serving task.
            NUTRI.mNutri.Seriale = ""
            Server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LabelPictureDrawsTwoOrThreeColumns()
        Dim Ricetta As New NUTRI.clsRicetta With {.Nome = "Frollini"}
        ' Only kJ and salt are set, so a dark pixel in the kJ band comes from that value being
        ' drawn.
        Ricetta.Totale.Energia_KJ = 2000
        Ricetta.Totale.Sale = 1.5
        Using f As New NUTRI.frmRptNutri With {.Dati = Ricetta, .Documento = ""}
            f.Show()
            ' rdb2 and rdb3 choose the two- or three-column layout, and Button1 redraws pctTabella
            ' with it.
            f.rdb2.Checked = True
            f.Button1.PerformClick()
            Dim Due = CType(f.pctTabella.Image, Bitmap)
            ' the value of kJ ends at x 610 on line 105, its % RI at x 910
            Assert.True(Scritto(Due, 560, 610, 105))
            ' With two columns, nothing is drawn where the % RI column would be.
            Assert.False(Scritto(Due, 860, 910, 105))
            f.rdb3.Checked = True
            f.Button1.PerformClick()
            Dim Tre = CType(f.pctTabella.Image, Bitmap)
            Assert.True(Scritto(Tre, 560, 610, 105))
            Assert.True(Scritto(Tre, 860, 910, 105))
            ' In the three-column layout, the % RI column is drawn further down as well.
            Assert.True(Scritto(Tre, 860, 910, 720))
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Scans a band of x0 to x1 by 15 pixels starting at y, and returns True at the first pixel
    ''' with brightness below 0.5. For example, (560, 610, 105) covers x 560–610 and y 105–119.
    ''' </summary>
    Private Shared Function Scritto(ByVal b As Bitmap, ByVal x0 As Integer, ByVal x1 As Integer, ByVal y As Integer) As Boolean
        For x As Integer = x0 To x1
            For yy As Integer = y To y + 14
                If b.GetPixel(x, yy).GetBrightness < 0.5 Then Return True
            Next
        Next
        Return False
    End Function

End Class
