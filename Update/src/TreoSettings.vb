' Holds a format version and several folder paths in memory, and loads or saves them as a one-row
' XML DataSet whose table is SistemaUtente. GetInfoXml fills the properties from an existing file
' according to the Versione value it finds. SetInfoXml rebuilds the DataSet from the properties
' and overwrites the file. Both report their outcome as a ResponsIOXml value instead of throwing,
' and show a message box when an exception occurs.
Imports System
Imports System.IO
Imports System.Data

Public Class TreoSettings
    ''' <summary>
    ''' Every backing field starts as an empty string, so a property read before a successful load
    ''' returns an empty string rather than Nothing.
    ''' </summary>
    Private _PathDocumenti As String = ""
    Private _PathImmagini As String = ""
    Private _PathSpool As String = ""
    Private _PathPlugins As String = ""
    Private _PathFincati As String = ""
    Private _Version As String = ""

    ''' <summary>
    ''' Reads row 0 of SistemaUtente, and Versione decides which columns are copied: version 2 reads
    ''' CartellaFincati in addition to the four folders of version 1.
    ''' </summary>
    Public Function GetInfoXml(ByVal NameFileXml As String) As ResponsIOXml
        If (Not System.IO.File.Exists(NameFileXml)) Then
            Return ResponsIOXml.FileNotExist
        Else
            Dim dsDatiConI As New DataSet()
            Try
                dsDatiConI.ReadXml(NameFileXml)

                ' Version is assigned before the check, so an unknown version stays in Version
                ' after FileVersionError is returned. A missing table, column or row throws here
                ' and ends as FileGetError.
                Me.Version = dsDatiConI.Tables("SistemaUtente").Rows(0)("Versione").ToString()
                Select Case Me.Version
                    Case "1"
                        Me.PathDocumenti = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaDocumenti").ToString()
                        Me.PathImmagini = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaImmagini").ToString()
                        Me.PathSpool = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaSpool").ToString()
                        Me.PathPlugins = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaPlugins").ToString()
                    Case "2"
                        Me.PathDocumenti = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaDocumenti").ToString()
                        Me.PathImmagini = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaImmagini").ToString()
                        Me.PathSpool = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaSpool").ToString()
                        Me.PathPlugins = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaPlugins").ToString()
                        Me.PathFincati = dsDatiConI.Tables("SistemaUtente").Rows(0)("CartellaFincati").ToString()
                    Case Else
                        ' No path property is changed on this branch, so the earlier values
                        ' remain.
                        Return ResponsIOXml.FileVersionError
                End Select

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "GetInfoXml")
                Return ResponsIOXml.FileGetError
            Finally
                ' Runs on every exit from the Try, including the early error returns.
                dsDatiConI.Dispose()
            End Try
        End If
        Return ResponsIOXml.FileOK
    End Function

    ''' <summary>
    ''' The target file must already exist; its contents are replaced, not merged, by a freshly
    ''' built DataSet.
    ''' </summary>
    Public Function SetInfoXml(ByVal NameFileXml As String, Optional ByVal Versione As String = "") As ResponsIOXml

        If (Not System.IO.File.Exists(NameFileXml)) Then
            Return ResponsIOXml.FileNotExist
        Else
            Dim dsDatiConI As New DataSet()
            Try
                ' DataSetName becomes the root element of the written XML, and the table name
                ' becomes the element wrapping the single row.
                dsDatiConI.DataSetName = "Settings"
                dsDatiConI.Tables.Add("SistemaUtente")

                ' An empty Versione keeps the Version already held, for example the one GetInfoXml
                ' loaded. A non-empty value stays in Version even when the write then fails.
                If Versione <> "" Then
                    Me.Version = Versione
                End If

                ' Only version 1 is written, so a Version of "2" or an empty Version returns
                ' FileVersionError, and PathFincati is never saved.
                Select Case Me.Version
                    Case "1"
                        dsDatiConI.Tables("SistemaUtente").Columns.Add("Versione")
                        dsDatiConI.Tables("SistemaUtente").Columns.Add("CartellaDocumenti")
                        dsDatiConI.Tables("SistemaUtente").Columns.Add("CartellaImmagini")
                        dsDatiConI.Tables("SistemaUtente").Columns.Add("CartellaSpool")
                        dsDatiConI.Tables("SistemaUtente").Columns.Add("CartellaPlugins")
                        ' Five slots, indices 0 to 4, in the same order as the columns added
                        ' above.
                        Dim obj(4) As String
                        obj(0) = Me.Version
                        obj(1) = Me.PathDocumenti
                        obj(2) = Me.PathImmagini
                        obj(3) = Me.PathSpool
                        obj(4) = Me.PathPlugins
                        dsDatiConI.Tables("SistemaUtente").Rows.Add(obj)
                        dsDatiConI.WriteXml(NameFileXml)
                    Case Else
                        Return ResponsIOXml.FileVersionError
                End Select

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "SetInfoXml")
                Return ResponsIOXml.FileGetError
            Finally
                dsDatiConI.Dispose()
            End Try
        End If
        Return ResponsIOXml.FileOK
    End Function

#Region "Property"
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal Value As String)
            _Version = Value
        End Set
    End Property
    Public Property PathDocumenti() As String
        Get
            Return _PathDocumenti
        End Get
        Set(ByVal Value As String)
            _PathDocumenti = Value
        End Set
    End Property

    Public Property PathImmagini() As String
        Get
            Return _PathImmagini
        End Get
        Set(ByVal Value As String)
            _PathImmagini = Value
        End Set
    End Property

    Public Property PathSpool() As String
        Get
            Return _PathSpool
        End Get
        Set(ByVal Value As String)
            _PathSpool = Value
        End Set
    End Property
    Public Property PathPlugins() As String
        Get
            Return _PathPlugins
        End Get
        Set(ByVal Value As String)
            _PathPlugins = Value
        End Set
    End Property
    Public Property PathFincati() As String
        Get
            Return _PathFincati
        End Get
        Set(ByVal Value As String)
            _PathFincati = Value
        End Set
    End Property
#End Region


End Class
