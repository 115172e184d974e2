Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Update's install of a package and its backup, in the test program's own folder as Update does in its own.
''' </summary>
Public Class AggiornamentoTest

    ''' <summary>
    ''' Update works in the folder it starts from, so the package, the program and dati all sit
    ''' where the tests run. That state outlives each test.
    ''' </summary>
    Private ReadOnly Cartella As String = Application.StartupPath
    Private ReadOnly Dati As String = Path.Combine(Application.StartupPath, "dati")

    Private Sub Pulisci()
        ' Each test starts clean: it clears the data databases, any .accdb left in the program
        ' folder and the NUTRIold backups.
        For Each f As String In Directory.GetFiles(Dati, "*.accdb").Concat(Directory.GetFiles(Cartella, "*.accdb")).Concat(Directory.GetFiles(Cartella, "NUTRIold.*"))
            File.Delete(f)
        Next
    End Sub

    <Fact>
    Public Sub InstallsThePackageAndCarriesTheDataOfEveryDatabase()
        Pulisci()
        NuovoDb(Path.Combine(Dati, "NUTRI.accdb"), "INSERT INTO RICETTA VALUES (1, 'Frollini', 40)", "INSERT INTO VALNUTRI (IDKEY, ALIMENTO) VALUES (5, 'Burro')",
                "INSERT INTO PARAMETRI VALUES ('STAMPANTE', 'PDF')")
        NuovoDb(Path.Combine(Dati, "Negozio2.accdb"), "INSERT INTO RICETTA VALUES (8, 'Crostata', 90)")
        NuovoDb(Path.Combine(Dati, "Utenti.accdb"), "INSERT INTO PARAMETRI VALUES ('UTENTE', 'mario')")
        ' the package: NUTRI.exe, the template (with a row in VALNUTRI and the parameters) and the users' template
        Dim Pacco As String = NuovaCartella()
        ' The package's NUTRI.exe is a copy of the installed one, so the bytes of the program stay
        ' the same. The test checks the files and the data, not a new program.
        File.Copy(Path.Combine(Cartella, "NUTRI.exe"), Path.Combine(Pacco, "NUTRI.exe"))
        NuovoDb(Path.Combine(Pacco, "NUTRI.accdb"), "INSERT INTO VALNUTRI (IDKEY, ALIMENTO) VALUES (1, 'Farina')", "INSERT INTO PARAMETRI VALUES ('STAMPANTE', '')")
        NuovoDb(Path.Combine(Pacco, "Utenti.accdb"), "INSERT INTO PARAMETRI VALUES ('UTENTE', '')")
        Directory.CreateDirectory(Path.Combine(Cartella, "update"))
        Dim Zip As String = Path.Combine(Cartella, "update", "NUTRI.zip")
        ' File.Delete does not throw for a missing file, so a zip left from an earlier run is
        ' removed either way.
        File.Delete(Zip)
        Dim Zipper As New FastZip()
        ' Not recursive, so only the files at the top of Pacco go into the archive, with no folder
        ' in their names.
        Zipper.CreateZip(Zip, Pacco, False, "")

        Dim Titoli = ConFinestre(Sub() Assert.True(New Update.frmAggiorna().Aggiornamento()), Sub(f) Premi(f, DialogResult.OK))

        Assert.Empty(Titoli)
        ' The old program is kept as NUTRIold.exe, beside the new NUTRI.exe.
        Assert.True(File.Exists(Path.Combine(Cartella, "NUTRIold.exe")))
        Assert.True(File.Exists(Path.Combine(Cartella, "NUTRI.exe")))
        ' Each database gets a "§" copy beside it. Ordinal order puts "§" after all the ASCII
        ' letters, which fixes the expected order.
        Assert.Equal({"NUTRI.accdb", "Negozio2.accdb", "Utenti.accdb", "§NUTRI.accdb", "§Negozio2.accdb", "§Utenti.accdb"},
                     Directory.GetFiles(Dati, "*.accdb").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Assert.Equal("1|Frollini|40", Leggi(Path.Combine(Dati, "NUTRI.accdb"), "SELECT * FROM RICETTA"))
        ' The template's non-empty VALNUTRI wins: 'Burro' (5) is not carried, so only 1|Farina
        ' remains, while RICETTA and STAMPANTE keep the user's values.
        Assert.Equal("1|Farina", Leggi(Path.Combine(Dati, "NUTRI.accdb"), "SELECT IDKEY, ALIMENTO FROM VALNUTRI"))
        Assert.Equal("STAMPANTE|PDF", Leggi(Path.Combine(Dati, "NUTRI.accdb"), "SELECT * FROM PARAMETRI"))
        ' every database gets the template, the users' one the package's own
        Assert.Equal("8|Crostata|90", Leggi(Path.Combine(Dati, "Negozio2.accdb"), "SELECT * FROM RICETTA"))
        Assert.Equal("1|Farina", Leggi(Path.Combine(Dati, "Negozio2.accdb"), "SELECT IDKEY, ALIMENTO FROM VALNUTRI"))
        ' The package's Utenti.accdb holds UTENTE with an empty value, and the user's 'mario'
        ' replaces it.
        Assert.Equal("UTENTE|mario", Leggi(Path.Combine(Dati, "Utenti.accdb"), "SELECT * FROM PARAMETRI"))
        Pulisci()
    End Sub

    <Fact>
    Public Sub AFailedDownloadInstallsNothing()
        Pulisci()
        Dim Programma As Byte() = File.ReadAllBytes(Path.Combine(Cartella, "NUTRI.exe"))
        ' The completion handler is private, so reflection calls it with a WebException, as a
        ' download that cannot reach the server would report it.
        Dim Completato = GetType(Update.frmAggiorna).GetMethod("Downloader_DownloadFileCompleted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim Errore As New ComponentModel.AsyncCompletedEventArgs(New Net.WebException("Impossibile connettersi al server remoto"), False, Nothing)
        Using f As New Update.frmAggiorna
            ' a window of the install that follows the failure fails the test here, before the End that ends it
            Dim Titoli = ConFinestre(Sub() Completato.Invoke(f, {f, Errore}),
                                     Sub(w)
                                         ' This check runs while the warning is still open, before
                                         ' anything after it can run: no backup of the program
                                         ' exists yet.
                                         Assert.False(File.Exists(Path.Combine(Cartella, "NUTRIold.exe")))
                                         Premi(w, DialogResult.OK)
                                     End Sub)
            Assert.Equal({"Attenzione!"}, Titoli)
        End Using
        ' The program's bytes are unchanged, so nothing was installed.
        Assert.Equal(Programma, File.ReadAllBytes(Path.Combine(Cartella, "NUTRI.exe")))
    End Sub

    <Fact>
    Public Sub ACorruptPackageGivesTheProgramBack()
        Pulisci()
        Dim Programma As Byte() = File.ReadAllBytes(Path.Combine(Cartella, "NUTRI.exe"))
        Dim Pacco As String = NuovaCartella()
        ' the package holds another NUTRI.exe than the one installed
        File.WriteAllBytes(Path.Combine(Pacco, "NUTRI.exe"), Programma.Reverse.ToArray)
        Directory.CreateDirectory(Path.Combine(Cartella, "update"))
        Dim Zip As String = Path.Combine(Cartella, "update", "NUTRI.zip")
        File.Delete(Zip)
        Dim Zipper As New FastZip()
        Zipper.CreateZip(Zip, Pacco, False, "")
        ' the package cut short: no central directory
        File.WriteAllBytes(Zip, File.ReadAllBytes(Zip).Take(CInt(New FileInfo(Zip).Length \ 2)).ToArray)
        Dim Risultato As Boolean = True

        Dim Titoli = ConFinestre(Sub() Risultato = New Update.frmAggiorna().Aggiornamento(), Sub(f) Premi(f, DialogResult.OK))

        Assert.False(Risultato)
        Assert.Equal({"Attenzione!"}, Titoli)
        ' The installed bytes match the originals, so a program replaced during the failed install
        ' was put back.
        Assert.Equal(Programma, File.ReadAllBytes(Path.Combine(Cartella, "NUTRI.exe")))
    End Sub

    <Fact>
    Public Sub BackupZipsTheDataFolder()
        Dim Destinazione As String = NuovaCartella()
        Using f As New Update.frmAggiorna
            f.fbdMain.SelectedPath = Destinazione
            File.WriteAllText(Path.Combine(Cartella, "NUTRI.updater"), "")
            ' PerformClick does nothing while the button cannot be selected, which needs the form
            ' to be shown.
            f.Show()
            Dim Titoli = ConFinestre(Sub() f.btnBKDati.PerformClick(),
                                     Sub(w) Premi(w, If(w.Text = "Copia dati?", DialogResult.Yes, DialogResult.OK)))
            Assert.Equal("Copia di Backup!", Titoli.Last)
        End Using
        ' Destinazione is a new folder, so Single proves that exactly one Dati*.zip was written.
        Dim Zip As String = Directory.GetFiles(Destinazione, "Dati*.zip").Single
        Dim Voci As New List(Of String)
        Using z As New ZipFile(Zip)
            For Each v As ZipEntry In z
                Voci.Add(v.Name)
            Next
        End Using
        ' After sorting, the entries must equal the file names of dati exactly, with no file
        ' missing and none extra.
        Assert.Equal(Directory.GetFiles(Dati).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x), Voci.OrderBy(Function(x) x))
        ' NUTRI.sql, the schema, is always in dati, so the comparison above is never two empty
        ' lists.
        Assert.Contains("NUTRI.sql", Voci)
    End Sub

End Class
