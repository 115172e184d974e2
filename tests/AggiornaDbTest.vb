''' <summary>
''' Update's data migration, frmAggiorna.aggiornaDB, on databases made from the schema.
''' </summary>
Public Class AggiornaDbTest

    <Fact>
    Public Sub CarriesRowsIntoEmptyTablesAndParametriByCampo()
        Dim Cartella As String = NuovaCartella()
        ' The source is the "§" copy. SOLO_VECCHIO exists only there and STAMPANTE holds 'PDF', so
        ' each PARAMETRI case can be told apart in the result.
        Dim Origine As String = NuovoDb(Path.Combine(Cartella, "§NUTRI.accdb"),
            "INSERT INTO RICETTA VALUES (1, 'Frollini', 40)", "INSERT INTO RICETTA VALUES (2, 'Crostata', 90)",
            "INSERT INTO VALNUTRI (IDKEY, ALIMENTO) VALUES (7, 'Burro vecchio')",
            "INSERT INTO PARAMETRI VALUES ('STAMPANTE', 'PDF')", "INSERT INTO PARAMETRI VALUES ('SOLO_VECCHIO', 'x')")
        Dim Destinazione As String = NuovoDb(Path.Combine(Cartella, "NUTRI.accdb"),
            "INSERT INTO VALNUTRI (IDKEY, ALIMENTO) VALUES (1, 'Farina nuova')",
            "INSERT INTO PARAMETRI VALUES ('STAMPANTE', '')", "INSERT INTO PARAMETRI VALUES ('NUOVO', 'n')")

        ' Any window closes at once, but Assert.Empty on the titles then fails the test, so the
        ' migration must run without a single message.
        Dim Titoli = ConFinestre(Sub() Assert.True(New Update.frmAggiorna().aggiornaDB(Origine, Destinazione)), Sub(f) f.Close())

        Assert.Empty(Titoli)
        Assert.Equal("1|Frollini|40;2|Crostata|90", Leggi(Destinazione, "SELECT * FROM RICETTA ORDER BY IDKEY"))
        ' a table that already holds rows is left as it is
        Assert.Equal("1|Farina nuova", Leggi(Destinazione, "SELECT IDKEY, ALIMENTO FROM VALNUTRI"))
        ' Source {STAMPANTE:PDF, SOLO_VECCHIO:x} into destination {STAMPANTE:'', NUOVO:n} gives
        ' NUOVO|n;STAMPANTE|PDF: known fields take the old value, and fields absent from the
        ' destination are not added.
        Assert.Equal("NUOVO|n;STAMPANTE|PDF", Leggi(Destinazione, "SELECT * FROM PARAMETRI ORDER BY CAMPO"))
    End Sub

    <Fact>
    Public Sub ATableMissingInTheDestinationIsToldAndTheOthersAreCarried()
        Dim Cartella As String = NuovaCartella()
        ' ALTRA exists only in the source, so copying it into the empty destination fails on that
        ' table alone.
        Dim Origine As String = NuovoDb(Path.Combine(Cartella, "§NUTRI.accdb"), "CREATE TABLE ALTRA (X INTEGER)", "INSERT INTO ALTRA VALUES (5)",
            "INSERT INTO RICETTA VALUES (1, 'Frollini', 40)")
        Dim Destinazione As String = NuovoDb(Path.Combine(Cartella, "NUTRI.accdb"))
        Dim Risultato As Boolean = False

        Dim Titoli = ConFinestre(Sub() Risultato = New Update.frmAggiorna().aggiornaDB(Origine, Destinazione), Sub(f) Premi(f, DialogResult.OK))

        Assert.True(Risultato)
        ' Only the last title is checked, so other windows may come first; the failure on ALTRA is
        ' told as "Istruzione DB".
        Assert.Equal("Istruzione DB", Titoli.Last)
        Assert.Equal("1|Frollini|40", Leggi(Destinazione, "SELECT * FROM RICETTA"))
    End Sub

    <Fact>
    Public Sub DestinationThatCannotBeOpenedGivesFalseWithItsMessage()
        Dim Cartella As String = NuovaCartella()
        Dim Origine As String = NuovoDb(Path.Combine(Cartella, "§NUTRI.accdb"))
        Dim Risultato As Boolean = True

        ' manca.accdb is never made, and Open throws when the file is missing, so exactly one
        ' warning must appear.
        Dim Titoli = ConFinestre(Sub() Risultato = New Update.frmAggiorna().aggiornaDB(Origine, Path.Combine(Cartella, "manca.accdb")), Sub(f) Premi(f, DialogResult.OK))

        Assert.False(Risultato)
        Assert.Equal({"Avvisare l'Assistenza!!"}, Titoli)
    End Sub

End Class
