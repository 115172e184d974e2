Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Public Class frmAggiorna
    ''' <summary>
    ''' Declared WithEvents so its progress and completion events drive this form. There is a single
    ''' instance, so CancelAsync in btnAnnulla_Click stops the download that btnAggiorna_Click
    ''' started.
    ''' </summary>
    Dim WithEvents Downloader As New System.Net.WebClient

    Private Sub Label2_Click(sender As System.Object, e As System.EventArgs) Handles Label2.Click

    End Sub

    ''' <summary>
    ''' The visible label marks a download in progress, because only the progress handler and
    ''' Aggiornamento show it. The End statement terminates the process whether or not a download
    ''' was running.
    ''' </summary>
    Private Sub btnAnnulla_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnulla.Click
        If lblDescrizione.Visible Then
            Downloader.CancelAsync()
            lblDescrizione.Hide()
            prgDati.Value = 0
        End If
        End
    End Sub

    Private Sub frmAggiorna_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The marker file must sit next to the executable or the updater shows a message and
        ' exits. Because the marker is deleted on use, each one allows a single launch.
        If File.Exists(Application.StartupPath & "\" & My.Settings.NOMEPRG & ".updater") Then
            File.Delete(Application.StartupPath & "\" & My.Settings.NOMEPRG & ".updater")
            Me.Text = "Aggiornamento " & My.Settings.DESCPRG
        Else
            MsgBox("Update è un componente di " & My.Settings.NOMEPRG) : End
        End If
    End Sub
    ''' <summary>
    ''' Runs a non-query and opens the connection if it is closed, leaving it open afterwards.
    ''' AfterRec receives the affected row count. On an OleDbException, AfterRec keeps the value
    ''' passed in (0 by default), so the result is False; other exception types propagate after the
    ''' command is disposed.
    ''' </summary>
    Public Function PutRec(ByVal NonQuery As String, ByVal cn As OleDb.OleDbConnection, Optional ByRef AfterRec As Int64 = 0, Optional ByVal NOMESS As Boolean = False) As Boolean
        Dim cm As New OleDb.OleDbCommand(NonQuery, cn)

        If cn.State = ConnectionState.Closed Then cn.Open()
        Try
            AfterRec = cm.ExecuteNonQuery()
        Catch ex As OleDb.OleDbException
            If NOMESS = False Then
                MsgBox("Comando: " & NonQuery & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Information, "Istruzione DB")
            End If
        Finally
            cm.Dispose()
        End Try
        ' For example, an INSERT that copies 3 rows sets AfterRec to 3 and returns True, while one
        ' that copies 0 rows returns False.
        PutRec = AfterRec > 0
    End Function

    Private Sub btnAggiorna_Click(sender As System.Object, e As System.EventArgs) Handles btnAggiorna.Click
        If Not Directory.Exists(Application.StartupPath & "\update") Then Directory.CreateDirectory(Application.StartupPath & "\update")
        ' PATHSAVE is appended with no separator, so the setting must begin with one.
        ' Aggiornamento rebuilds the same path to find the zip, so both places must stay in step.
        Dim pathsave As String = Application.StartupPath & My.Settings.PATHSAVE
        Try
            ' A leftover file from an earlier run is removed so the new download starts clean.
            If File.Exists(pathsave) Then File.Delete(pathsave)
            ' DownloadFileAsync returns at once, and the rest of the update continues in
            ' Downloader_DownloadFileCompleted. With no connection, the program ends.
            If ConnectionStateInternet.ConnessioneInternet() Then Downloader.DownloadFileAsync(New Uri(My.Settings.PATHDOWNLOAD), pathsave) Else MsgBox("Non è presente una connessione internet!", MsgBoxStyle.Information, "Operazione annullata!") : End
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attenzione!")
        End Try
    End Sub

    Private Sub Downloader_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles Downloader.DownloadFileCompleted
        prgDati.Value = 0
        If e.Error IsNot Nothing Then MsgBox(e.Error.Message, MsgBoxStyle.Information, "Attenzione!") : Exit Sub
        lblDescrizione.Text = "Aggiornamento Dati e Programma in corso..."
        ' Extraction and migration run only when the DATABASE setting is True. Otherwise the
        ' handler returns with the zip downloaded and the form still open. Both branches of
        ' Aggiornamento end the process.
        If My.Settings.DATABASE Then
            If Aggiornamento() = False Then
                MsgBox("Contattare l'assistenza!", MsgBoxStyle.Information, "Attenzione!")
                End
            Else
                MsgBox("Aggiornamento completato!", MsgBoxStyle.Information, "Attenzione!")
                End
            End If
        End If
    End Sub

    Private Sub Downloader_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs) Handles Downloader.DownloadProgressChanged
        prgDati.Value = e.ProgressPercentage
        lblDescrizione.Show()
        lblDescrizione.Text = "Download in corso ... " & e.ProgressPercentage & "%"
    End Sub
    ''' <summary>
    ''' Removes earlier "old" copies, renames the current exe and pdb to "old", extracts the zip
    ''' over the application folder, then moves data into the new databases. Progress reads 10 after
    ''' the rename, 20 after extraction, gains 70/N per archive, and ends at 100. Any exception is
    ''' shown and turns into False.
    ''' </summary>
    Public Function Aggiornamento() As Boolean
        Try

            ' RenameFile throws when the target name already exists, so older backups are cleared
            ' before the renames.
            If File.Exists(Application.StartupPath & "\" & My.Settings.NOMEPRG & "old.exe") Then
                File.Delete(Application.StartupPath & "\" & My.Settings.NOMEPRG & "old.exe")
            End If
            If File.Exists(Application.StartupPath & "\" & My.Settings.NOMEPRG & "old.pdb") Then
                File.Delete(Application.StartupPath & "\" & My.Settings.NOMEPRG & "old.pdb")
            End If


            ' RenameFile takes only the new file name, not a path. Moving the executable aside
            ' lets extraction write a file under its original name.
            If File.Exists(Application.StartupPath & "\" & My.Settings.NOMEPRG & ".exe") Then My.Computer.FileSystem.RenameFile(Application.StartupPath & "\" & My.Settings.NOMEPRG & ".exe", My.Settings.NOMEPRG & "old.exe")
            If File.Exists(Application.StartupPath & "\" & My.Settings.NOMEPRG & ".pdb") Then My.Computer.FileSystem.RenameFile(Application.StartupPath & "\" & My.Settings.NOMEPRG & ".pdb", My.Settings.NOMEPRG & "old.pdb")

            lblDescrizione.Show()
            lblDescrizione.Text = "Aggiornamento in corso... 10%" : prgDati.Value = 10
            Dim MyZip As New FastZip()
            Try
                MyZip.ExtractZip(Application.StartupPath & My.Settings.PATHSAVE, Application.StartupPath, "")
            Catch
                ' the executables renamed above go back in place
                For Each Estensione As String In {".exe", ".pdb"}
                    If File.Exists(Application.StartupPath & "\" & My.Settings.NOMEPRG & "old" & Estensione) Then File.Copy(Application.StartupPath & "\" & My.Settings.NOMEPRG & "old" & Estensione, Application.StartupPath & "\" & My.Settings.NOMEPRG & Estensione, True)
                Next
                ' Rethrowing sends the failure to the outer handler, which shows it and returns
                ' False.
                Throw
            End Try
            lblDescrizione.Text = "Aggiornamento in corso... 20%" : prgDati.Value = 20
            ' The NOMEDB file in the application folder acts as a template. Each archive in dati
            ' is renamed with a "§" prefix, the template is copied to the original name, and
            ' aggiornaDB copies the saved data into it. The user archive is skipped here and
            ' handled afterwards.
            If File.Exists(Application.StartupPath & "\" & My.Settings.NOMEDB) Then
                Dim ArrNomeDbArchivio() As String = Directory.GetFiles(Application.StartupPath & "\dati", "*.accdb")
                For Each NomeDbArchivio As String In ArrNomeDbArchivio
                    If Not Path.GetFileName(NomeDbArchivio).ToUpper = My.Settings.NOMEDBUSER.ToUpper Then
                        Dim NomeDbSimb As String
                        ' Contains tests the full path, so a "§" anywhere in it skips the file,
                        ' including backups from earlier runs.
                        If Not NomeDbArchivio.Contains("§") Then
                            NomeDbSimb = "§" & Path.GetFileName(NomeDbArchivio)
                            ' Deleting an older backup of the same name keeps the rename from
                            ' failing.
                            If File.Exists(Application.StartupPath & "\dati\" & NomeDbSimb) Then
                                File.Delete(Application.StartupPath & "\dati\" & NomeDbSimb)
                                Application.DoEvents()
                            End If
                            My.Computer.FileSystem.RenameFile(NomeDbArchivio, NomeDbSimb)
                            Application.DoEvents()
                            File.Copy(Application.StartupPath & "\" & My.Settings.NOMEDB, NomeDbArchivio)
                            Application.DoEvents()
                            If aggiornaDB(Application.StartupPath & "\dati\" & NomeDbSimb, NomeDbArchivio) = False Then
                                MsgBox("Aggiornamento archivio dati: " & vbNewLine & NomeDbArchivio & vbNewLine & " non riuscito!" & vbNewLine & "Contattare l'assistenza!", MsgBoxStyle.Information, "Attenzione!")
                            End If
                        End If
                        ' The 70 points are split over every .accdb file, including "§" copies
                        ' that are skipped, but not the user archive. The Integer Value is rounded
                        ' at each step: with 4 files, 20 + 17.5 becomes 38, then 56, then 74.
                        prgDati.Value += 70 / ArrNomeDbArchivio.Length
                        lblDescrizione.Text = "Aggiornamento in corso... " & prgDati.Value.ToString("###,##0.00") & "%"
                    End If
                Next
            End If

            ' The existence test looks in the application folder, but the rename works on the copy
            ' in dati. If that copy is absent, RenameFile throws and the outer handler returns
            ' False.
            If File.Exists(Application.StartupPath & "\" & My.Settings.NOMEDBUSER) Then
                Dim NomeDbUser As String = My.Settings.NOMEDBUSER
                If File.Exists(Application.StartupPath & "\dati\§" & NomeDbUser) Then File.Delete(Application.StartupPath & "\dati\§" & NomeDbUser)
                My.Computer.FileSystem.RenameFile(Application.StartupPath & "\dati\" & NomeDbUser, "§" & NomeDbUser)
                File.Copy(Application.StartupPath & "\" & My.Settings.NOMEDBUSER, Application.StartupPath & "\dati\" & NomeDbUser)
                If aggiornaDB(Application.StartupPath & "\dati\§" & NomeDbUser, Application.StartupPath & "\dati\" & NomeDbUser) = False Then
                    MsgBox("Aggiornamento archivio utenti " & NomeDbUser & " non riuscito!" & vbNewLine & "Contattare l'assistenza!", MsgBoxStyle.Information, "Attenzione!")
                End If
            End If

            prgDati.Value = 100 : lblDescrizione.Text = "Aggiornamento in corso... 100%"
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attenzione!")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the query yields at least one row. On an OleDbException it shows the
    ''' message and returns the default False. The connection is opened if needed and left open.
    ''' </summary>
    Public Function ExistRec(ByVal Query As String, ByVal cn As OleDb.OleDbConnection) As Boolean
        Dim cm As New OleDb.OleDbCommand(Query, cn)
        If cn.State = ConnectionState.Closed Then cn.Open()
        Try
            Dim dr As OleDb.OleDbDataReader
            dr = cm.ExecuteReader
            ExistRec = dr.HasRows
            dr.Close()
        Catch ex As OleDb.OleDbException
            MsgBox(ex.Message)
        Finally
            cm.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Copies data from the renamed old archive (origin) into the freshly copied template
    ''' (destination). The parameters are untyped, so they arrive as Object, and CStr is used where
    ''' a string is needed.
    ''' </summary>
    Public Function aggiornaDB(NomeDbOrigine, NomeDbDestinazione) As Boolean
        Try
            Dim Result As Boolean = False
            If Not connectionDBPath("", cnd, NomeDbDestinazione) Then
                MsgBox("ATTENZIONE!! Non riuscita la connessione al DB di Destinazione!" & vbNewLine & NomeDbDestinazione, MsgBoxStyle.Critical, "Avvisare l'Assistenza!!")
                Return False
            Else
                If cnd.State = ConnectionState.Closed Then cnd.Open()
            End If
            If connectionDBPath("", cn, NomeDbOrigine) Then
                If cn.State = ConnectionState.Closed Then cn.Open()
                ' {0} is filled with each table name. The IN clause lets the origin connection
                ' insert straight into the destination file, and single quotes in the path are
                ' doubled to keep the SQL literal valid.
                Dim SQLSTR As String = "INSERT INTO [{0}] IN '" & Replace(CStr(NomeDbDestinazione), "'", "''") & "' SELECT * FROM [{0}]"
                ' The schema lists every kind of table, and only rows whose TABLE_TYPE is exactly
                ' "TABLE" are migrated.
                Dim dt As DataTable = cn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, Nothing})
                For cnt As Integer = 0 To dt.Rows.Count - 1
                    If dt.Rows(cnt)("TABLE_TYPE").ToString = "TABLE" Then
                        ' PARAMETRI is merged key by key: destination rows keep the template's
                        ' keys but take the stored VALORi. Keys that exist only in the old archive
                        ' are not added.
                        If "PARAMETRI" = dt.Rows(cnt)("TABLE_NAME").ToString().ToUpper Then
                            If cnd.State = ConnectionState.Closed Then cnd.Open()
                            Dim cmm As New OleDb.OleDbCommand("SELECT * FROM PARAMETRI", cn)
                            Dim drParametri As OleDb.OleDbDataReader = cmm.ExecuteReader()
                            Do While drParametri.Read
                                Dim CMD As New OleDb.OleDbCommand("update PARAMETRI set VALORi=? where CAMPO=?", cnd)
                                CMD.Parameters.Add("Valori", OleDb.OleDbType.WChar).Value = drParametri.Item("VALORi")
                                CMD.Parameters.Add("Campo", OleDb.OleDbType.WChar).Value = drParametri.Item("campo")
                                CMD.ExecuteNonQuery()
                                CMD.Dispose()
                            Loop
                            drParametri.Close()
                            cmm.Dispose()
                            ' Closing the destination here is harmless, because ExistRec and the
                            ' next PARAMETRI pass reopen it when closed.
                            cnd.Close()
                        Else
                            ' Other tables are copied in full only when the destination table is
                            ' empty, so a table that already holds template rows keeps them and
                            ' gets no old data. PutRec's result is ignored.
                            If Not ExistRec("Select * from [" & dt.Rows(cnt)("TABLE_NAME").ToString() & "]", cnd) Then PutRec(String.Format(SQLSTR, dt.Rows(cnt)("TABLE_NAME").ToString()), cn)
                        End If
                    End If
                Next
            Else
                MsgBox("Connessione al db " & NomeDbOrigine & " non riuscita", MsgBoxStyle.Information, "Operazione Fallita!")
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attenzione!")
            Return False
        Finally
            ' Both connections are closed on every exit path, including the early returns.
            cn.Close() : cnd.Close()
        End Try
    End Function

    Private Sub btnBKDati_Click(sender As System.Object, e As System.EventArgs) Handles btnBKDati.Click
        ' Si richiede conferma prima di procedere nell'operazione
        If MsgBox("Conferma copia di BK dati?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Copia dati?") = MsgBoxResult.No Then
            Exit Sub
        End If
        fbdMain.Description = "Cartella di destinazione copia di BK"
        If Not (fbdMain.ShowDialog() = DialogResult.OK) Then
            Exit Sub
        End If
        Dim strOrigine As String = Application.StartupPath & "\dati"
        If strOrigine.Length = 0 Then
            System.Windows.Forms.MessageBox.Show("Prego specificare la cartella")
            Exit Sub
        ElseIf Not Directory.Exists(strOrigine) Then
            System.Windows.Forms.MessageBox.Show(strOrigine, "Cartella non trovata")
            Exit Sub
        End If
        ' The timestamp in the name keeps successive backups in the same folder from overwriting
        ' each other.
        Dim strDestinazione As String = fbdMain.SelectedPath & "\Dati" & Now.ToString("yyyyMMdd-HHmmss") & ".zip"
        ' Lets the folder dialog finish repainting before the blocking compression starts.
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor

        Try
            Dim MyZip As FastZip = New FastZip()
            MyZip.CreateEmptyDirectories = True
            ' The True argument recurses into subfolders, and together with CreateEmptyDirectories
            ' the whole dati tree, empty folders included, goes into the zip.
            MyZip.CreateZip(strDestinazione, strOrigine, True, "")
            MyZip = Nothing
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attenzione!")
            Exit Sub
        End Try
        Me.Cursor = Cursors.Default
        System.Windows.Forms.MessageBox.Show("Operazione completata", "Copia di Backup!")

    End Sub

End Class
