''' <summary>
''' Update: its start guard and its TreoSettings.
''' </summary>
Public Class UpdateTest

    <Fact>
    Public Sub StartWithMarkerDeletesItAndTitlesTheWindow()
        ' The marker sits next to the running program. Opening frmAggiorna must remove it.
        Dim Marker As String = Path.Combine(Application.StartupPath, "NUTRI.updater")
        File.WriteAllText(Marker, "")
        Using f As New Update.frmAggiorna
            f.Show()
            Assert.False(File.Exists(Marker))
            ' The caption is built from DESCPRG in Update's own settings.
            Assert.Equal("Aggiornamento " & Update.My.Settings.DESCPRG, f.Text)
            Assert.Contains("NUTRI", f.Text)
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Writes a settings file with the given Versione and four folder elements. Fincati is inserted
    ''' as raw XML inside SistemaUtente, after the folders.
    ''' </summary>
    Private Function FileXml(ByVal Versione As String, Optional ByVal Fincati As String = "") As String
        Dim Percorso As String = Path.Combine(NuovaCartella(), "settings.xml")
        File.WriteAllText(Percorso, "<Settings><SistemaUtente><Versione>" & Versione & "</Versione><CartellaDocumenti>doc</CartellaDocumenti>" &
                          "<CartellaImmagini>img</CartellaImmagini><CartellaSpool>spool</CartellaSpool><CartellaPlugins>plug</CartellaPlugins>" &
                          Fincati & "</SistemaUtente></Settings>")
        Return Percorso
    End Function

    <Fact>
    Public Sub GetInfoXmlReadsVersionOneAndTwoAndRefusesOthers()
        Dim s As New Update.TreoSettings
        ' With no CartellaFincati element, PathFincati stays "".
        Assert.Equal(Update.ResponsIOXml.FileOK, s.GetInfoXml(FileXml("1")))
        Assert.Equal({"1", "doc", "img", "spool", "plug", ""}, {s.Version, s.PathDocumenti, s.PathImmagini, s.PathSpool, s.PathPlugins, s.PathFincati})

        ' The same object is reused, and version 2 also reads CartellaFincati.
        Assert.Equal(Update.ResponsIOXml.FileOK, s.GetInfoXml(FileXml("2", "<CartellaFincati>fin</CartellaFincati>")))
        Assert.Equal("fin", s.PathFincati)

        ' A fresh object, so no values from s can hide what an unread file leaves behind.
        Dim t As New Update.TreoSettings
        Assert.Equal(Update.ResponsIOXml.FileVersionError, t.GetInfoXml(FileXml("3")))
        ' Version is read before the check, but the refused file leaves every path at "".
        Assert.Equal("3", t.Version)
        Assert.Equal("", t.PathDocumenti)
        Assert.Equal(Update.ResponsIOXml.FileNotExist, t.GetInfoXml(Path.Combine(NuovaCartella(), "manca.xml")))
    End Sub

    <Fact>
    Public Sub SetInfoXmlWritesVersionOneOnly()
        Dim Percorso As String = FileXml("1")
        Dim s As New Update.TreoSettings With {.PathDocumenti = "D", .PathImmagini = "I", .PathSpool = "S", .PathPlugins = "P"}
        ' The new paths are written into the version 1 file, then read back through a separate
        ' object so that no in-memory value can stand in for the file.
        Assert.Equal(Update.ResponsIOXml.FileOK, s.SetInfoXml(Percorso, "1"))
        Dim r As New Update.TreoSettings
        r.GetInfoXml(Percorso)
        Assert.Equal({"1", "D", "I", "S", "P"}, {r.Version, r.PathDocumenti, r.PathImmagini, r.PathSpool, r.PathPlugins})

        Dim Prima As String = File.ReadAllText(Percorso)
        ' Asking for version 2 is refused, and the file is left byte for byte as it was.
        Assert.Equal(Update.ResponsIOXml.FileVersionError, s.SetInfoXml(Percorso, "2"))
        Assert.Equal(Prima, File.ReadAllText(Percorso))
        Assert.Equal(Update.ResponsIOXml.FileNotExist, s.SetInfoXml(Path.Combine(NuovaCartella(), "manca.xml"), "1"))
    End Sub

End Class
