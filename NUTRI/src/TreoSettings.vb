''' <summary>
''' Holds the program's folder paths and format version, loaded from and saved to an XML file
''' through a DataSet whose SistemaUtente table carries one row of named columns. GetInfoXml fills
''' the properties from that row and replaces each empty path with a startup-folder subfolder,
''' creating it if missing. SetInfoXml writes the current properties back. Both report a
''' ResponsIOXml value instead of throwing, and both need the file to exist already.
''' </summary>
Public Class TreoSettings

    ''' <summary>
    ''' Every path starts empty, which GetInfoXml treats as unset and replaces with a default
    ''' folder.
    ''' </summary>
    Private _PathDocumenti As String = ""
    Private _PathImmagini As String = ""
    Private _PathSpool As String = ""
    Private _PathPlugins As String = ""
    Private _PathFincati As String = ""
    Private _Version As String = ""


    Public Property PathFincati As String
        Get
            Return _PathFincati
        End Get
        Set(value As String)
            _PathFincati = value
        End Set
    End Property

    ''' <summary>
    ''' When the file is absent, returns FileNotExist and changes no property. Returns
    ''' FileVersionError for a version other than 1 or 2, FileGetError for any read failure, and
    ''' FileOK otherwise. Properties assigned before a failure keep their new values.
    ''' </summary>
    Public Function GetInfoXml(NameFileXml As String) As ResponsIOXml
        If Not System.IO.File.Exists(NameFileXml) Then
            Return ResponsIOXml.FileNotExist

        Else
            Dim MyDB = New DataSet()
            Try
                MyDB.ReadXml(NameFileXml)
                ' Version is stored before it is checked, so an unknown value stays in the
                ' property. A missing table, row or column throws and ends in the Catch block.
                Version = MyDB.Tables("SistemaUtente").Rows(0)("Versione").ToString()
                Select Case Version
                    ' Version 1 files have no CartellaFincati column, so PathFincati keeps its
                    ' earlier value and is defaulted below only if empty.
                    Case "1"
                        PathDocumenti = MyDB.Tables("SistemaUtente").Rows(0)("CartellaDocumenti").ToString()
                        PathImmagini = MyDB.Tables("SistemaUtente").Rows(0)("CartellaImmagini").ToString()
                        PathSpool = MyDB.Tables("SistemaUtente").Rows(0)("CartellaSpool").ToString()
                        PathPlugins = MyDB.Tables("SistemaUtente").Rows(0)("CartellaPlugins").ToString()
                    Case "2"
                        PathDocumenti = MyDB.Tables("SistemaUtente").Rows(0)("CartellaDocumenti").ToString()
                        PathImmagini = MyDB.Tables("SistemaUtente").Rows(0)("CartellaImmagini").ToString()
                        PathSpool = MyDB.Tables("SistemaUtente").Rows(0)("CartellaSpool").ToString()
                        PathPlugins = MyDB.Tables("SistemaUtente").Rows(0)("CartellaPlugins").ToString()
                        PathFincati = MyDB.Tables("SistemaUtente").Rows(0)("CartellaFincati").ToString()
                    Case Else
                        '   Versione Non riconosciuta
                        Return ResponsIOXml.FileVersionError
                End Select
                '   Controllo Integrità dei Path 
                If PathDocumenti = "" Then
                    ' For either version, each empty path becomes a fixed subfolder of
                    ' Application.StartupPath; an empty CartellaSpool, for example, gives
                    ' StartupPath & "\SPOOL". That folder is created if it does not exist.
                    ' Non-empty paths are used as they are, without checking.
                    PathDocumenti = Application.StartupPath & "\DATI"
                    If Not System.IO.Directory.Exists(Application.StartupPath + "\DATI") Then
                        System.IO.Directory.CreateDirectory(Application.StartupPath + "\DATI")
                    End If
                End If
                If PathFincati = "" Then
                    PathFincati = Application.StartupPath & "\FINCATI"
                    If Not System.IO.Directory.Exists(Application.StartupPath + "\FINCATI") Then
                        System.IO.Directory.CreateDirectory(Application.StartupPath + "\FINCATI")
                    End If
                End If
                If PathImmagini = "" Then
                    PathImmagini = Application.StartupPath & "\IMMAGINI"
                    If Not System.IO.Directory.Exists(Application.StartupPath + "\IMMAGINI") Then
                        System.IO.Directory.CreateDirectory(Application.StartupPath + "\IMMAGINI")
                    End If
                End If
                If PathSpool = "" Then
                    PathSpool = Application.StartupPath & "\SPOOL"
                    If Not System.IO.Directory.Exists(Application.StartupPath + "\SPOOL") Then
                        System.IO.Directory.CreateDirectory(Application.StartupPath + "\SPOOL")
                    End If
                End If
                If PathPlugins = "" Then
                    PathPlugins = Application.StartupPath & "\Plugins"
                    If Not System.IO.Directory.Exists(Application.StartupPath + "\Plugins") Then
                        System.IO.Directory.CreateDirectory(Application.StartupPath + "\Plugins")
                    End If
                End If
            Catch ex As System.Exception
                ' Any exception, including a failed folder creation, is shown in a message box and
                ' becomes FileGetError instead of propagating.
                MsgBox(ex.Message, vbInformation, "GetInfoXml")
                Return ResponsIOXml.FileGetError
            Finally
                ' Runs on every exit from the Try, including the early Return for an unknown
                ' version.
                MyDB.Dispose()
            End Try
        End If
        Return ResponsIOXml.FileOK
    End Function

    ''' <summary>
    ''' Builds a new document instead of editing the existing one and overwrites the file with
    ''' WriteXml. A non-empty Versione first replaces Version.
    ''' </summary>
    Public Function SetInfoXml(NameFileXml As String, Optional Versione As String = "") As ResponsIOXml
        If Not System.IO.File.Exists(NameFileXml) Then
            Return ResponsIOXml.FileNotExist

        Else
            Dim MyDB = New DataSet()
            Try
                MyDB.DataSetName = "Settings"
                MyDB.Tables.Add("SistemaUtente")

                If Versione <> "" Then Version = Versione
                ' Only version 1 is written. Any other Version, including 2 or empty, returns
                ' FileVersionError without writing, and PathFincati is never saved.
                Select Case Version
                    Case "1"
                        MyDB.Tables("SistemaUtente").Columns.Add("Versione")
                        MyDB.Tables("SistemaUtente").Columns.Add("CartellaDocumenti")
                        MyDB.Tables("SistemaUtente").Columns.Add("CartellaImmagini")
                        MyDB.Tables("SistemaUtente").Columns.Add("CartellaSpool")
                        MyDB.Tables("SistemaUtente").Columns.Add("CartellaPlugins")
                        ' Rows.Add assigns by position, so this order must match the columns added
                        ' above.
                        MyDB.Tables("SistemaUtente").Rows.Add(New String() {Version, PathDocumenti, PathImmagini, PathSpool, PathPlugins})
                        MyDB.WriteXml(NameFileXml)
                    Case Else
                        '   Versione Non riconosciuta
                        Return ResponsIOXml.FileVersionError

                End Select


            Catch ex As System.Exception
                MsgBox(ex.Message, vbInformation, "SetInfoXml")
                Return ResponsIOXml.FileGetError
            Finally
                MyDB.Dispose()
            End Try
        End If
        Return ResponsIOXml.FileOK
    End Function


    Public Property Version As String
        Get
            Return _Version
        End Get
        Set(value As String)
            _Version = value
        End Set
    End Property

    Public Property PathDocumenti As String
        Get
            Return _PathDocumenti
        End Get
        Set(value As String)
            _PathDocumenti = value
        End Set
    End Property

    Public Property PathImmagini As String
        Get
            Return _PathImmagini
        End Get
        Set(value As String)
            _PathImmagini = value
        End Set
    End Property

    Public Property PathSpool As String
        Get
            Return _PathSpool
        End Get
        Set(value As String)
            _PathSpool = value
        End Set
    End Property

    Public Property PathPlugins As String
        Get
            Return _PathPlugins
        End Get
        Set(value As String)
            _PathPlugins = value
        End Set
    End Property
End Class
