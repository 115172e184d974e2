' Shared helpers for a recipe nutrition program: launchers for a modal lookup form, small OleDb
' routines that build SQL text by concatenation and run it, HTML report builders for recipes, a
' barcode image composer and two percentage calculators. Each lookup launcher configures a
' frmGetCod, raises GetCodeOpen while the dialog is shown modally, and disposes the form
' afterwards. The data routines open the connection when it is closed but differ in closing it:
' DelRec and GetCombo always close it, GetValue closes it only if it opened it, and GetNewId,
' PutRec, GetAutoComplete, recordset and the report builders leave it open. The report builders
' accumulate HTML in a string and return it, and the three rpt builders return an empty string
' when their query yields no rows.
Imports System.Drawing.Image

Module mNutri

    Public AnnoRif As Integer ' riferimento contabile
    Public Const CodApp As Integer = 146
    Public Const pwdDB As String = "DB_PASSWORD_PLACEHOLDER"

    Public Seriale As String = ""
    ''' <summary>
    ''' True only while an openGetCod dialog is on screen; every overload sets it before ShowDialog
    ''' and clears it after disposing the form.
    ''' </summary>
    Public GetCodeOpen As Boolean = False
    Public ValoreGetCod As String = ""
    Public ValueGetCod() As String
    Public TestoGetCod As String = ""
    Public Testo2GetCod As String = "", Testo3GetCod As String = "", Testo4GetCod As String = "", Testo5GetCod As String = "", Testo6GetCod As String = "", Testo7GetCod As String = ""


    Public Const NoRefresch As Integer = 0
    Public PathApplicativo As String = ""
    Public cognomenome As String = "1" 'si e no per default
    Public CurrentDB As String = ""

    Public VersionePro As Boolean = True
    ''' <summary>
    ''' Assigning Nothing to a Date gives its default value, Date.MinValue, not a null.
    ''' </summary>
    Public DATADEMO As Date = Nothing
    Public GGDEMO As Integer = 15
    Public ISDEMO As Boolean = False
    ' stringa che determina se attivata la riga di ricerca veloce
    Public FastFind As String = "1"

    ''' <summary>
    ''' This overload also hands the form a colour, a column index and a value (bcColore, bcNcol,
    ''' bcValore), with bcNcol defaulting to -1; the result is whatever ShowDialog returns.
    ''' </summary>
    Function openGetCod(ByVal descrizione As String, ByVal query As String, ByVal conny As OleDb.OleDbConnection, ByVal bcColore As Color, Optional ByVal valore As String = "", Optional ByVal bcNcol As Integer = -1, Optional bcValore As String = "") As DialogResult
        Dim FormGCod As New frmGetCod
        FormGCod.Descrizione = descrizione
        FormGCod.CN = conny
        FormGCod.Query = query
        FormGCod.Valore = valore
        FormGCod.BCNCol = bcNcol
        FormGCod.BCColore = bcColore
        FormGCod.BCValore = bcValore
        ' RicercaDB is True when the query text contains a "?" anywhere, so a query ending in
        ' "LIKE ?" gives True and a query with no "?" gives False; every overload repeats this
        ' test.
        FormGCod.RicercaDB = IIf(query.IndexOf("?") < 0, False, True)  '  metodo_ricerca
        ' The flag is raised just before the modal call and lowered only after Dispose, so any
        ' code that runs while the dialog is up sees True.
        GetCodeOpen = True
        openGetCod = FormGCod.ShowDialog
        FormGCod.Dispose()
        GetCodeOpen = False
    End Function
    ''' <summary>
    ''' This overload passes the Checked argument to the form's Cheked property and an optional
    ''' object as FrmLink; FrmLink is set after the flag is raised but before the dialog opens.
    ''' </summary>
    Function openGetCod(ByVal descrizione As String, ByVal query As String, ByVal Checked As Boolean, ByVal conny As OleDb.OleDbConnection, Optional ByVal valore As String = "", Optional ByVal frmLink As Object = Nothing) As DialogResult
        Dim FormGCod As New frmGetCod
        FormGCod.Cheked = Checked
        FormGCod.Descrizione = descrizione
        FormGCod.CN = conny
        FormGCod.Query = query
        FormGCod.Valore = valore
        FormGCod.RicercaDB = IIf(query.IndexOf("?") < 0, False, True)  '  metodo_ricerca
        GetCodeOpen = True
        FormGCod.FrmLink = frmLink
        openGetCod = FormGCod.ShowDialog
        FormGCod.Dispose()
        GetCodeOpen = False
    End Function
    ''' <summary>
    ''' Only the description, query, connection and starting value are set, so the form's other
    ''' properties keep their own defaults.
    ''' </summary>
    Function openGetCod(ByVal descrizione As String, ByVal query As String, ByVal conny As OleDb.OleDbConnection, Optional ByVal valore As String = "") As DialogResult
        Dim FormGCod As New frmGetCod
        FormGCod.Descrizione = descrizione
        FormGCod.CN = conny
        FormGCod.Query = query
        FormGCod.Valore = valore
        FormGCod.RicercaDB = IIf(query.IndexOf("?") < 0, False, True) '  metodo_ricerca
        GetCodeOpen = True
        openGetCod = FormGCod.ShowDialog
        FormGCod.Dispose()
        GetCodeOpen = False
    End Function
    ''' <summary>
    ''' lvwItm is ByRef: the form receives it before the dialog opens, and afterwards
    ''' Util02Net.ClonaListViewItem is called with the form's LwvItm and the caller's item.
    ''' </summary>
    Function openGetCod(ByVal descrizione As String, ByVal query As String, ByRef lvwItm As System.Windows.Forms.ListViewItem, ByVal conny As OleDb.OleDbConnection, Optional ByVal valore As String = "") As DialogResult
        Dim FormGCod As New frmGetCod
        FormGCod.LwvItm = lvwItm
        FormGCod.Descrizione = descrizione
        FormGCod.CN = conny
        FormGCod.Query = query
        FormGCod.Valore = valore
        FormGCod.RicercaDB = IIf(query.IndexOf("?") < 0, False, True) '  metodo_ricerca
        GetCodeOpen = True
        openGetCod = FormGCod.ShowDialog
        ' This call must stay before FormGCod.Dispose, while the form's LwvItm can still be
        ' reached.
        Util02Net.ClonaListViewItem(FormGCod.LwvItm, lvwItm)
        FormGCod.Dispose()
        GetCodeOpen = False
    End Function
    ''' <summary>
    ''' Same as the minimal overload, but CampoGruppo is also passed to the form unchanged.
    ''' </summary>
    Function openGetCod(ByVal descrizione As String, ByVal query As String, ByVal CampoGruppo As String, ByVal conny As OleDb.OleDbConnection, Optional ByVal valore As String = "") As DialogResult
        Dim FormGCod As New frmGetCod
        FormGCod.Descrizione = descrizione
        FormGCod.CN = conny
        FormGCod.Query = query
        FormGCod.Valore = valore
        FormGCod.CampoGruppo = CampoGruppo
        FormGCod.RicercaDB = IIf(query.IndexOf("?") < 0, False, True) '  metodo_ricerca
        GetCodeOpen = True
        openGetCod = FormGCod.ShowDialog
        FormGCod.Dispose()
        GetCodeOpen = False
    End Function
    ''' <summary>
    ''' Returns MAX(NomeCmp)+1 from NomeTbl, with Filtro appended verbatim after the table name, so
    ''' Filtro must be empty or a full clause such as "WHERE IDRIC = 5". For example, a filtered
    ''' maximum of 41 gives 42. An empty table, or no matching rows, gives a DBNull maximum that is
    ''' treated as 0, so the result is 1. On any exception a message is shown and the function
    ''' returns 0, the default for Long, because the result is never assigned. The connection is
    ''' opened if closed and left open.
    ''' </summary>
    Function GetNewId(ByVal NomeTbl As String, ByVal NomeCmp As String, ByVal Filtro As String, ByVal cn As OleDb.OleDbConnection) As Long
        Dim comy As OleDb.OleDbCommand
        Dim ret_val As Long, sSQL As String
        Try
            sSQL = "SELECT MAX(" & NomeCmp & ") AS MAXID FROM [" & NomeTbl & "] " & Filtro
            comy = New OleDb.OleDbCommand(sSQL, cn)
            If cn.State = ConnectionState.Closed Then cn.Open()
            ' A DBNull maximum becomes 0 here, which makes the first ID 1.
            ret_val = IIf(IsDBNull(comy.ExecuteScalar), 0, comy.ExecuteScalar)
            GetNewId = ret_val + 1
            comy.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Caricamento nuovo ID")
        End Try
    End Function
    ''' <summary>
    ''' Builds the same query as the filtered overload but has no filter and no Try, so any
    ''' exception reaches the caller, including one for a missing table or column.
    ''' </summary>
    Function GetNewId(ByVal NomeTbl As String, ByVal NomeCmp As String, ByVal cn As OleDb.OleDbConnection) As Long
        Dim comy As OleDb.OleDbCommand
        Dim ret_val As Long, sSQL As String
        sSQL = "SELECT MAX(" & NomeCmp & ") AS MAXID FROM [" & NomeTbl & "]"
        comy = New OleDb.OleDbCommand(sSQL, cn)
        If cn.State = ConnectionState.Closed Then cn.Open()
        ret_val = IIf(IsDBNull(comy.ExecuteScalar), 0, comy.ExecuteScalar)
        GetNewId = ret_val + 1
        comy.Dispose()
    End Function
    ''' <summary>
    ''' Deletes the rows whose NameCmp equals id, using the Access-style "DELETE * FROM" form.
    ''' Returns True only when at least one row was deleted, so an id that no longer exists gives
    ''' False. The connection is closed afterwards on both the success path and the OleDb error
    ''' path, even if the caller had it open.
    ''' </summary>
    Public Function DelRec(ByVal NameTbl As String, ByVal NameCmp As String, ByVal id As Long, ByVal cn As OleDb.OleDbConnection) As Boolean
        Dim sSQL As String
        sSQL = "DELETE * FROM " & NameTbl & " WHERE " & NameCmp & " =" & id
        Dim cmdToExecute As OleDb.OleDbCommand = New OleDb.OleDbCommand(sSQL, cn)
        Dim AfterRec As Integer
        ' The connection is opened before the Try, so a failure to open goes to the caller instead
        ' of showing a message.
        If cn.State = ConnectionState.Closed Then cn.Open()
        Try
            AfterRec = cmdToExecute.ExecuteNonQuery()
        Catch ex As OleDb.OleDbException
            MsgBox(ex.Message)
            cmdToExecute.Dispose() : cn.Close()
            Return False
        End Try
        cmdToExecute.Dispose()
        cn.Close()
        If AfterRec > 0 Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Filtro is the WHERE condition without the keyword: "CODICE = 7 AND TIPO = 2" produces
    ''' "DELETE * FROM &lt;table&gt; WHERE CODICE = 7 AND TIPO = 2". The result and the closing
    ''' rules are the same as the id overload.
    ''' </summary>
    Public Function DelRec(ByVal NameTbl As String, ByVal Filtro As String, ByVal cn As OleDb.OleDbConnection) As Boolean
        Dim sSQL As String
        sSQL = "DELETE * FROM " & NameTbl & " WHERE " & Filtro
        Dim cmdToExecute As OleDb.OleDbCommand = New OleDb.OleDbCommand(sSQL, cn)
        Dim AfterRec As Integer
        If cn.State = ConnectionState.Closed Then cn.Open()
        Try
            AfterRec = cmdToExecute.ExecuteNonQuery()
        Catch ex As OleDb.OleDbException
            MsgBox(ex.Message)
            cmdToExecute.Dispose() : cn.Close()
            Return False
        End Try
        cmdToExecute.Dispose()
        cn.Close()
        If AfterRec > 0 Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Runs any non-query statement; AfterRec, passed ByRef, receives the number of affected rows,
    ''' and the result is True only when that count is above zero. The connection is opened if
    ''' closed and left open, and the command is disposed in Finally on every path.
    ''' </summary>
    Public Function PutRec(ByVal NonQuery As String, ByVal cn As OleDb.OleDbConnection, Optional ByRef AfterRec As Long = 0) As Boolean
        Dim comy As OleDb.OleDbCommand
        comy = New OleDb.OleDbCommand(NonQuery, cn)
        If cn.State = ConnectionState.Closed Then cn.Open()
        Try
            AfterRec = comy.ExecuteNonQuery()
        Catch ex As OleDb.OleDbException
            ' For these two OleDb error codes the user is offered an installer instead of the raw
            ' message; any other OleDb error message is shown as is.
            If ex.ErrorCode = -2147024882 Or ex.ErrorCode = -2147217904 Then '  out of memory ? Or errore inserimento NULL non consentito
                ' PathFileBat starts as "\" (length 1), so a length above 1 later means a tools or
                ' tool folder was found; the executable name is appended only when that file
                ' exists under Application.StartupPath. For example, with
                ' tools\AccessDatabaseEngine.exe present the path becomes
                ' "\tools\AccessDatabaseEngine.exe", which is then appended to the startup path.
                Dim PathFileBat As String = "\"
                ' The "tools" and "tool" folders are looked up relative to the current directory,
                ' with "tools" checked first. The installer is looked for, and started, under
                ' Application.StartupPath.
                If IO.Directory.Exists("tools") Then
                    PathFileBat += "tools\"
                    If IO.File.Exists(Application.StartupPath & PathFileBat & "AccessDatabaseEngine.exe") Then
                        PathFileBat += "AccessDatabaseEngine.exe"
                    End If
                ElseIf IO.Directory.Exists("tool") Then
                    PathFileBat += "tool\"
                    If IO.File.Exists(Application.StartupPath & PathFileBat & "AccessDatabaseEngine.exe") Then
                        PathFileBat += "AccessDatabaseEngine.exe"
                    End If
                End If
                If PathFileBat.Length > 1 Then
                    If MsgBox("Avviare programma (AccessDatabaseEngine.exe) di installazione" & vbNewLine & "Per la risoluzione del problema riscontrato", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Installare Motore Database Microsoft?") = MsgBoxResult.Yes Then
                        ' End follows the launch, so the application stops at once and the caller
                        ' never gets a result.
                        System.Diagnostics.Process.Start(Application.StartupPath & PathFileBat)
                        End
                    End If
                End If
            Else
                MsgBox(ex.Message)
            End If
        Finally
            comy.Dispose()
        End Try
        Return IIf(AfterRec > 0, True, False)
    End Function
    ''' <summary>
    ''' Returns the first column of the first row of "SELECT NomeCmp FROM NomeTbl Filtro" as text.
    ''' It returns "" when there is no row, when the value is DBNull, or after showing an OleDb
    ''' error. Filtro is appended verbatim, so it must include WHERE when used: NomeCmp
    ''' "DESCRIZIONE", NomeTbl "RICETTA" and Filtro "WHERE IDKEY = 3" return that row's description.
    ''' </summary>
    Public Function GetValue(ByVal NomeTbl As String, ByVal NomeCmp As String, ByVal Filtro As String, ByVal cn As OleDb.OleDbConnection) As String
        Dim comy As OleDb.OleDbCommand
        Dim sSQL As String, ret_val As String = ""
        Dim chiusura As Boolean = False
        Try
            sSQL = "SELECT " & NomeCmp & " FROM " & NomeTbl & " " & Filtro
            comy = New OleDb.OleDbCommand(sSQL, cn)
            ' Both statements after Then are conditional, so chiusura becomes True only when this
            ' call opened the connection; only then is it closed again, and a connection the
            ' caller already had open stays open.
            If cn.State = ConnectionState.Closed Then cn.Open() : chiusura = True
            If Not IsDBNull(comy.ExecuteScalar) Then
                ' ExecuteScalar gives Nothing when there is no row and DBNull when the value is
                ' null; both leave ret_val as "".
                If comy.ExecuteScalar IsNot Nothing Then
                    ret_val = comy.ExecuteScalar().ToString
                End If
            End If
            comy.Dispose()
            If chiusura = True Then cn.Close()
        Catch ex As OleDb.OleDbException
            MsgBox(ex.Message, MsgBoxStyle.Information, "Errore!")
            If chiusura = True Then cn.Close()
            Return ""
        End Try
        Return ret_val
    End Function
    ' carica dal Database il controllo combo che prende
    ' come PARAMETRI
    '   @cmbDati  Nome combo
    '   @SqlTesto istruzione SQL
    Public Sub GetCombo(ByRef cmbDati As ComboBox, ByVal SqlTesto As String)
        Dim rdr As OleDb.OleDbDataReader
        Dim com As OleDb.OleDbCommand
        If cn.State = ConnectionState.Closed Then cn.Open()
        com = New OleDb.OleDbCommand(SqlTesto, cn)
        rdr = com.ExecuteReader
        Dim List1 As New ArrayList
        Do While rdr.Read()
            List1.Add(New Util01Net.Parametro(rdr("DESCRIZIONE").ToString, rdr("IDKEY")))
        Loop
        ' An empty result binds an empty list, leaving the combo with no items.
        cmbDati.DataSource = List1
        cmbDati.DisplayMember = "Nome"
        cmbDati.ValueMember = "Id"
        rdr.Close()
        com.Dispose()
        cn.Close()
    End Sub

    ' carica dal Database il controllo autocomplete che prende 
    ' come PARAMETRI
    '   @Controllo  Nome Controllo
    '   @SqlTesto istruzione SQL
    Public Sub GetAutoComplete(ByRef Controllo As TextBox, ByVal SqlTesto As String)
        Dim rdr As OleDb.OleDbDataReader
        Dim com As OleDb.OleDbCommand
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            com = New OleDb.OleDbCommand(SqlTesto, cn)
            rdr = com.ExecuteReader
            Controllo.AutoCompleteCustomSource.Clear()
            Do While rdr.Read()
                Controllo.AutoCompleteCustomSource.Add(rdr(0).ToString)
            Loop
            rdr.Close()
            com.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ERRORE!")
        End Try
    End Sub
    ' ottieni record set in SQL
    Public Function recordset(ByVal Comando As String) As OleDb.OleDbDataReader
        Dim com As OleDb.OleDbCommand
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            com = New OleDb.OleDbCommand(Comando, cn)
            Return com.ExecuteReader()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Errore")
            ' When the error text contains the provider name tested here, the splash form is
            ' closed and frmACE is shown modally before Nothing is returned; DoEvents lets the
            ' close be processed so the splash does not stay behind the dialog.
            If ex.Message.Contains("Microsoft.ACE.OLEDB.12.0") Then
                frmSplashScreen.Close()
                Application.DoEvents()
                Dim fAce As New frmACE
                fAce.ShowDialog()
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Markup over cost as a percentage: (importo - costo) / costo * 100. Importo 15 with costo 10
    ''' gives 50, and importo 8 with costo 10 gives -20. A cost of zero or less returns 0 instead of
    ''' dividing.
    ''' </summary>
    Public Function CalcolaRicarico(ByVal importo As Decimal, ByVal costo As Decimal) As Single
        Dim rTorno As Single = 0
        If costo > 0 Then rTorno = (importo - costo) / costo * 100
        Return rTorno
    End Function

    ''' <summary>
    ''' Builds a full HTML page for one recipe from the object alone, with no database access. The
    ''' page shows the name, the ingredient text, then a nutrition table with values per 100 g,
    ''' their share of the reference intake, values per portion of PesoPorzione grams, and that
    ''' share again. Totale supplies the per-100 g values and ValoriMedi the reference intakes.
    ''' </summary>
    Public Function ViewWeb(ByVal TITOLO As String, ByVal Ricetta As clsRicetta) As String
        Dim buf As String = "<html>"

        buf += "<head>"
        buf += "<meta http-equiv=""Content-Language"" content=""it"">"
        buf += "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">"
        buf += "<meta name=""GENERATOR"" content=""Microsoft FrontPage 4.0"">"
        buf += "<meta name=""ProgId"" content=""FrontPage.Editor.Document"">"
        buf += "<title>Descrizione</title>"
        buf += "</head>"

        buf += "<body>"
        buf += "<h1 align=""left"">" & Ricetta.Nome & "</h1>"

        buf += "<h3 align=""left"">Ingredienti:</h3> "
        buf += "<p><font size=""2"">" & Ricetta.Ingredienti & "</font></p>"

        buf += "<h1 align=""left"">" & TITOLO & "</h1> <hr>"

        buf += "<table border=""1"" width=""100%"" cellpadding=""0"">"
        buf += "  <tr>"
        ' Every data row below follows these five headings in order: label, per 100 g, % RI, per
        ' portion, % RI.
        buf += "    <td width=""30%"" style=""text-align: center"">Valori nutrizionali medi per</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">100 g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">% RI*</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.PesoPorzione & " g **</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">% RI*</td>"
        buf += "  </tr>"

        buf += "  <tr>"
        buf += "    <td width=""30%"">Energia</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.Totale.Energia_KJ.ToString("##0") & " KJ <BR>" & Ricetta.Totale.Energia_Kcal.ToString("##0") & " Kcal</td>"
        ' The share of the reference intake is value / reference * 100. For example, 250 Kcal per
        ' 100 g against a reference of 2000 Kcal gives 12.5, which "##0.##" prints as "12.5".
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Energia_KJ / Ricetta.ValoriMedi.Energia_KJ * 100).ToString("##0.##") & " % <BR>" & (Ricetta.Totale.Energia_Kcal / Ricetta.ValoriMedi.Energia_Kcal * 100).ToString("##0.##") & " % </td>"
        ' The per-portion value is the per-100 g value / 100 * PesoPorzione: 250 Kcal with an 80 g
        ' portion gives 200 Kcal, and "##0" rounds it to a whole number.
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Energia_KJ / 100 * Ricetta.PesoPorzione).ToString("##0") & " KJ <BR>" & (Ricetta.Totale.Energia_Kcal / 100 * Ricetta.PesoPorzione).ToString("##0") & " Kcal</td>"
        ' The per-portion share chains both formulas: 250 / 100 * 80 / 2000 * 100 = 10.
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Energia_KJ / 100 * Ricetta.PesoPorzione / Ricetta.ValoriMedi.Energia_KJ * 100).ToString("##0.##") & " % <BR>" & (Ricetta.Totale.Energia_Kcal / 100 * Ricetta.PesoPorzione / Ricetta.ValoriMedi.Energia_Kcal * 100).ToString("##0.##") & " % </td>"
        buf += "  </tr>"

        buf += "  <tr>"
        buf += "    <td width=""30%"">Grassi</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.Totale.Lipidi_tot.ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Lipidi_tot / Ricetta.ValoriMedi.Lipidi_tot * 100).ToString("##0.##") & " % </td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Lipidi_tot / 100 * Ricetta.PesoPorzione).ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Lipidi_tot / 100 * Ricetta.PesoPorzione / Ricetta.ValoriMedi.Lipidi_tot * 100).ToString("##0.##") & " % </td>"
        buf += "  </tr>"

        buf += "  <tr>"
        buf += "    <td width=""30%"">di cui grassi saturi</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.Totale.Saturi_tot.ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Saturi_tot / Ricetta.ValoriMedi.Saturi_tot * 100).ToString("##0.##") & " % </td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Saturi_tot / 100 * Ricetta.PesoPorzione).ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Saturi_tot / 100 * Ricetta.PesoPorzione / Ricetta.ValoriMedi.Saturi_tot * 100).ToString("##0.##") & " % </td>"
        buf += "  </tr>"

        buf += "  <tr>"
        buf += "    <td width=""30%"">Carboidrati</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.Totale.Glucidi_tot.ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Glucidi_tot / Ricetta.ValoriMedi.Glucidi_tot * 100).ToString("##0.##") & " % </td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Glucidi_tot / 100 * Ricetta.PesoPorzione).ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Glucidi_tot / 100 * Ricetta.PesoPorzione / Ricetta.ValoriMedi.Glucidi_tot * 100).ToString("##0.##") & " % </td>"
        buf += "  </tr>"

        buf += "  <tr>"
        buf += "    <td width=""30%"">di cui zuccheri</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.Totale.Glucidi_solub.ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Glucidi_solub / Ricetta.ValoriMedi.Glucidi_solub * 100).ToString("##0.##") & " % </td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Glucidi_solub / 100 * Ricetta.PesoPorzione).ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Glucidi_solub / 100 * Ricetta.PesoPorzione / Ricetta.ValoriMedi.Glucidi_solub * 100).ToString("##0.##") & " % </td>"
        buf += "  </tr>"

        buf += "  <tr>"
        buf += "    <td width=""30%"">Fibre</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.Totale.Fibre_alim.ToString("##0.##") & " g</td>"
        ' The fibre row has no reference share, so both % cells show "--" and no ValoriMedi value
        ' is read for fibre.
        buf += "    <td width=""15%"" style=""text-align: center""> -- </td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Fibre_alim / 100 * Ricetta.PesoPorzione).ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center""> -- </td>"
        buf += "  </tr>"

        buf += "  <tr>"
        buf += "    <td width=""30%"">Proteine</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.Totale.Prot_tot_g.ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Prot_tot_g / Ricetta.ValoriMedi.Prot_tot_g * 100).ToString("##0.##") & " % </td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Prot_tot_g / 100 * Ricetta.PesoPorzione).ToString("##0.##") & " g </td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Prot_tot_g / 100 * Ricetta.PesoPorzione / Ricetta.ValoriMedi.Prot_tot_g * 100).ToString("##0.##") & " % </td>"
        buf += "  </tr>"

        buf += "  <tr>"
        buf += "    <td width=""30%"">Sale</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & Ricetta.Totale.Sale.ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Sale / Ricetta.ValoriMedi.Sale * 100).ToString("##0.##") & " % </td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Sale / 100 * Ricetta.PesoPorzione).ToString("##0.##") & " g</td>"
        buf += "    <td width=""15%"" style=""text-align: center"">" & (Ricetta.Totale.Sale / 100 * Ricetta.PesoPorzione / Ricetta.ValoriMedi.Sale * 100).ToString("##0.##") & " %</td>"
        buf += "  </tr>"

        buf += "</table>"

        buf += "<p><font size=""2"">Valori nutrizionali ottenuti conformemente al ""Regolamento CEE/UE 25 ottobre 2011, n. 1169"" art 31 comma 4 lettere c e d.</font></p>"
        buf += "<p><font size=""2"">*RI= Assunzioni di riferimento di un adulto medio (8400 KJ/2000 Kcal).</font></p>"
        buf += "<p><font size=""2"">**= Per pezzo.</font></p>"
        buf += "<hr>"
        buf += "<p><font size=""1"">Nutri - (c) Studio Esempio di Mario Rossi</font></p>"

        buf += "</body>"

        buf += "</html>"

        Return buf
    End Function
    ''' <summary>
    ''' Builds one HTML page listing every recipe with its ingredients, from a join of RICETTA,
    ''' INGREDIENTI and VALNUTRI that yields one row per ingredient. Rows are sorted by recipe
    ''' description, then recipe key, then quantity descending. This keeps all rows of one recipe
    ''' together, even when two recipes share a description, and lists the heaviest ingredient
    ''' first. cn is opened if needed and left open.
    ''' </summary>
    Public Function rptRegistroWeb(TITOLO As String) As String
        Dim Query As String = "SELECT RICETTA.IDKEY, RICETTA.DESCRIZIONE, VALNUTRI.ALIMENTO, VALNUTRI.Allergia " &
                                " FROM (RICETTA INNER JOIN INGREDIENTI ON RICETTA.IDKEY = INGREDIENTI.IDRIC) INNER JOIN VALNUTRI ON INGREDIENTI.IDING = VALNUTRI.IDKEY" &
                                " order by ricetta.descrizione, ricetta.idkey, ingredienti.qta desc"
        Dim buf As String = "<html>"

        buf += "<head>"
        buf += "<meta http-equiv=""Content-Language"" content=""it"">"
        buf += "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">"
        buf += "<meta name=""GENERATOR"" content=""Microsoft FrontPage 4.0"">"
        buf += "<meta name=""ProgId"" content=""FrontPage.Editor.Document"">"
        buf += "<title>Descrizione</title>"
        buf += "</head>"

        If cn.State = ConnectionState.Closed Then cn.Open()
        Dim comy As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, cn)
        Dim rdr As OleDb.OleDbDataReader = comy.ExecuteReader()

        buf += "<body>"
        buf += "<h1 align=""left"">" & TITOLO & "</h1> <hr>"
        ' OldId 0 means that no recipe has started yet, so this grouping assumes recipe keys are
        ' never 0.
        Dim OldId As Integer = 0
        If rdr.HasRows Then
            Do While rdr.Read()
                ' A new key starts a new recipe block and closes the previous paragraph first;
                ' keys 4, 4, 9 give a heading for recipe 4 with two ingredients, then
                ' "</font></p>" and a heading for recipe 9.
                If OldId <> rdr("idkey") Then
                    If OldId <> 0 Then buf += "</font></p>"
                    OldId = rdr("idkey")
                    buf += "<hr>"
                    buf += "<h1 align=""left"">" & rdr("Descrizione") & "</h1>"
                    buf += "<h3 align=""left"">Ingredienti:</h3> "
                    buf += "<p><font size=""2"">"

                End If
                ' Ingredients flagged in VALNUTRI.Allergia are printed in bold; every ingredient
                ' is followed by " - ", including the last one of a recipe.
                If rdr("Allergia") Then
                    buf += "<B>" & rdr("Alimento") & "</B> - "
                Else
                    buf += rdr("Alimento") & " - "
                End If

            Loop
        Else
            ' With no rows the head section already built is discarded and "" is returned.
            rdr.Close()
            comy.Dispose()
            Return ""
        End If
        rdr.Close()
        comy.Dispose()

        buf += "<hr>"
        buf += "<p><font size=""1"">Nutri - (c) Studio Esempio di Mario Rossi</font></p>"

        buf += "</body>"

        buf += "</html>"

        Return buf
    End Function
    ''' <summary>
    ''' Uses the same query, ordering and grouping as rptRegistroWeb, plus the quantity column. Each
    ''' ingredient becomes its own paragraph, "&lt;qta&gt; g. &lt;alimento&gt;", in bold when
    ''' flagged as an allergen. Returns "" when there are no rows; cn is left open.
    ''' </summary>
    Public Function rptRicetteLabWeb(ByVal Titolo As String) As String
        Dim Query As String = "SELECT RICETTA.IDKEY, RICETTA.DESCRIZIONE, VALNUTRI.ALIMENTO, VALNUTRI.Allergia, Ingredienti.qta " &
                                " FROM (RICETTA INNER JOIN INGREDIENTI ON RICETTA.IDKEY = INGREDIENTI.IDRIC) INNER JOIN VALNUTRI ON INGREDIENTI.IDING = VALNUTRI.IDKEY" &
                                " order by ricetta.descrizione, ricetta.idkey, ingredienti.qta desc"
        Dim buf As String = "<html>"

        buf += "<head>"
        buf += "<meta http-equiv=""Content-Language"" content=""it"">"
        buf += "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">"
        buf += "<meta name=""GENERATOR"" content=""Microsoft FrontPage 4.0"">"
        buf += "<meta name=""ProgId"" content=""FrontPage.Editor.Document"">"
        buf += "<title>Descrizione</title>"
        buf += "</head>"

        If cn.State = ConnectionState.Closed Then cn.Open()
        Dim comy As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, cn)
        Dim rdr As OleDb.OleDbDataReader = comy.ExecuteReader()

        buf += "<body>"
        buf += "<h1 align=""left"">" & Titolo & "</h1>"
        Dim OldId As Integer = 0
        If rdr.HasRows Then
            Do While rdr.Read()
                If OldId <> rdr("idkey") Then
                    If OldId <> 0 Then buf += "</font></p>"
                    OldId = rdr("idkey")
                    buf += "<hr>"
                    buf += "<h1 align=""left"">" & rdr("Descrizione") & "</h1>"
                    buf += "<h3 align=""left"">Ingredienti:</h3> "
                    buf += "<p><font size=""2"">"

                End If
                If rdr("Allergia") Then
                    buf += "<p><B>" & rdr("Qta") & " g. " & rdr("Alimento") & "</B></p>"
                Else
                    buf += "<p>" & rdr("Qta") & " g. " & rdr("Alimento") & "</p>"
                End If

            Loop
        Else
            rdr.Close()
            comy.Dispose()
            Return ""
        End If
        rdr.Close()
        comy.Dispose()

        buf += "<hr>"
        buf += "<p><font size=""1"">Nutri - (c) Studio Esempio di Mario Rossi</font></p>"

        buf += "</body>"

        buf += "</html>"

        Return buf
    End Function
    ''' <summary>
    ''' Builds the ingredient page for the single recipe whose key is ID, with each quantity scaled
    ''' by Rapporto and shown in both kilograms and grams. Unita is printed as given under the
    ''' recipe name. Returns "" when the join yields no rows for that ID, for example an unknown
    ''' key.
    ''' </summary>
    Public Function rptRicettaLabWeb(ByVal Unita As String, ByVal ID As Integer, ByVal Rapporto As Double) As String
        Dim Query As String = "SELECT RICETTA.IDKEY, RICETTA.DESCRIZIONE, VALNUTRI.ALIMENTO, VALNUTRI.Allergia, Ingredienti.qta " &
                                " FROM (RICETTA INNER JOIN INGREDIENTI ON RICETTA.IDKEY = INGREDIENTI.IDRIC) INNER JOIN VALNUTRI ON INGREDIENTI.IDING = VALNUTRI.IDKEY" &
                                " where ricetta.idkey = " & ID &
                                " order by ricetta.descrizione, ricetta.idkey, ingredienti.qta desc"
        Dim buf As String = "<html>"

        buf += "<head>"
        buf += "<meta http-equiv=""Content-Language"" content=""it"">"
        buf += "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">"
        buf += "<meta name=""GENERATOR"" content=""Microsoft FrontPage 4.0"">"
        buf += "<meta name=""ProgId"" content=""FrontPage.Editor.Document"">"
        buf += "<title>Descrizione</title>"
        buf += "</head>"

        If cn.State = ConnectionState.Closed Then cn.Open()
        Dim comy As OleDb.OleDbCommand = New OleDb.OleDbCommand(Query, cn)
        Dim rdr As OleDb.OleDbDataReader = comy.ExecuteReader()

        buf += "<body>"
        Dim OldId As Integer = 0
        If rdr.HasRows Then
            Do While rdr.Read()
                ' The ID filter gives every row the same key, so this block runs only for the
                ' first row.
                If OldId <> rdr("idkey") Then
                    If OldId <> 0 Then buf += "</font></p>"
                    OldId = rdr("idkey")
                    buf += "<h1 align=""left"">" & rdr("Descrizione") & "</h1>"
                    buf += "<hr>"
                    buf += "<p align=""left"">Unità: " & Unita & "</p> "

                    buf += "<h3 align=""left"">Ingredienti:</h3> "
                    buf += "<p><font size=""2"">"

                End If
                If rdr("Allergia") Then
                    ' The quantity shown is Qta * Rapporto, divided by 1000 for kilograms: Qta 250
                    ' with Rapporto 2 gives 0.5 Kg and 500 g. Both numbers use the format string
                    ' returned by Util02Net.giEuro(2).
                    buf += "<p><B>" & CDbl(rdr("Qta") * Rapporto / 1000).ToString(Util02Net.giEuro(2)) & " Kg. (" & CDbl(rdr("Qta") * Rapporto).ToString(Util02Net.giEuro(2)) & " g. ) " & rdr("Alimento") & "</B></p>"
                Else
                    buf += "<p>" & CDbl(rdr("Qta") * Rapporto / 1000).ToString(Util02Net.giEuro(2)) & " Kg. (" & CDbl(rdr("Qta") * Rapporto).ToString(Util02Net.giEuro(2)) & " g. ) " & rdr("Alimento") & "</p>"
                End If

            Loop
        Else
            rdr.Close()
            comy.Dispose()
            Return ""
        End If
        rdr.Close()
        comy.Dispose()

        buf += "<hr>"
        buf += "<p><font size=""1"">Nutri - (c) Studio Esempio di Mario Rossi</font></p>"

        buf += "</body>"

        buf += "</html>"

        Return buf
    End Function

    ''' <summary>
    ''' Renders a ListViewItem as an HTML page. A header row holds the image vari\wvleft.bmp from
    ''' the startup folder and TITOLO. Below it comes one row per subitem, including subitem 0, with
    ''' the subitem's Name as the label and its Text as the value, so a subitem without a name shows
    ''' only ":".
    ''' </summary>
    Public Function ViewWeb(ByVal TITOLO As String, ByVal itemView As System.Windows.Forms.ListViewItem, Optional Img As Boolean = False) As String
        Dim buf As String = "<html>"

        buf += "<head>"
        buf += "<meta http-equiv=""Content-Language"" content=""it"">"
        buf += "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">"
        buf += "<meta name=""GENERATOR"" content=""Microsoft FrontPage 4.0"">"
        buf += "<meta name=""ProgId"" content=""FrontPage.Editor.Document"">"
        buf += "<title>Descrizione</title>"
        buf += "</head>"

        buf += "<body>"

        ' Inizio Tabella Fissa

        buf += "<table border=""0"" width=""100%"" cellpadding=""0"">"

        buf += "  <tr>"
        buf += "    <td width=""12%""><img border=""0"" src='" & Application.StartupPath & "\vari\wvleft.bmp' width=""98"" height=""98""></td>"
        buf += "    <td width=""88%"" colspan=""2"">"
        buf += "      <h1 align=""left"">" & TITOLO & "</h1> <hr>"

        buf += "    </td>"
        buf += "  </tr>"

        ' Inizio Tabella Dinamica

        For Idx As Integer = 0 To itemView.SubItems.Count - 1
            buf += "  <tr>"
            buf += "    <td width=""12%""></td>"
            buf += "    <td width=""12%"">"
            buf += "      <b>" & itemView.SubItems(Idx).Name & ":</b></td>"
            ' Text that IsNumeric accepts, such as "300", goes inside a right-aligned paragraph;
            ' any other text stays left-aligned.
            buf += "    " & IIf(IsNumeric(itemView.SubItems(Idx).Text), "<td width=""76%""><p align=""right"">", "<td width=""76%"">") & "   " & itemView.SubItems(Idx).Text & "</td>"
            buf += "  </tr>"
        Next


        ' Fine tabella

        buf += "</table>"

        buf += "<p><font size=""1"">Realizzazione: Studio Esempio di Mario Rossi </font></p>"

        buf += "</body>"

        buf += "</html>"

        Return buf
    End Function

    ''' <summary>
    ''' Builds the same page as the ListViewItem overload, then adds a bordered DETTAGLIO table
    ''' filled from queryDett through recordset. The table's first row holds the reader's column
    ''' names and each later row holds one record's values as text. If recordset returns Nothing,
    ''' the table has only an empty header row. The reader is closed here and cn stays open.
    ''' </summary>
    Public Function ViewWeb(ByVal TITOLO As String, itemView As System.Windows.Forms.ListViewItem, queryDett As String, Optional Img As Boolean = False) As String
        Dim buf As String = "<html>"

        buf += "<head>"
        buf += "<meta http-equiv=""Content-Language"" content=""it"">"
        buf += "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">"
        buf += "<meta name=""GENERATOR"" content=""Microsoft FrontPage 4.0"">"
        buf += "<meta name=""ProgId"" content=""FrontPage.Editor.Document"">"
        buf += "<title>Descrizione</title>"
        buf += "</head>"

        buf += "<body>"

        ' Inizio Tabella Fissa

        buf += "<table border=""0"" width=""100%"" cellpadding=""0"">"

        buf += "  <tr>"
        buf += "    <td width=""12%""><img border=""0"" src='" & Application.StartupPath & "\vari\wvleft.bmp' width=""98"" height=""98""></td>"
        buf += "    <td width=""88%"" colspan=""2"">"
        buf += "      <h1 align=""left"">" & TITOLO & "</h1> <hr>"

        buf += "    </td>"
        buf += "  </tr>"

        ' Inizio Tabella Dinamica

        For Idx As Integer = 0 To itemView.SubItems.Count - 1
            buf += "  <tr>"
            buf += "    <td width=""12%""></td>"
            buf += "    <td width=""12%"">"
            buf += "      <b>" & itemView.SubItems(Idx).Name & ":</b></td>"
            buf += "    " & IIf(IsNumeric(itemView.SubItems(Idx).Text), "<td width=""76%""><p align=""right"">", "<td width=""76%"">") & "   " & itemView.SubItems(Idx).Text & "</td>"
            buf += "  </tr>"
        Next


        ' Inizio Tabella Dettaglio

        buf += "</table>"

        buf += "<b>DETTAGLIO</b>"

        ' recordset opens cn if needed; on failure it shows the error and returns Nothing, which
        ' the checks below handle.
        Dim rdr As OleDb.OleDbDataReader = recordset(queryDett)

        ' INTESTAZIONI
        buf += "<table border=""1"" width=""100%"" cellpadding=""0"">"

        buf += "<tr>"
        If rdr IsNot Nothing Then
            For Idx As Integer = 0 To rdr.FieldCount - 1
                buf += "<td><b>" & rdr.GetName(Idx) & "</b></td>"
            Next
        End If
        buf += "</tr>"

        If rdr IsNot Nothing Then
            While rdr.Read

                buf += "<tr>"
                For Idx As Integer = 0 To rdr.FieldCount - 1
                    ' Alignment is decided cell by cell from the text form, so one column can mix
                    ' alignments; a DBNull becomes an empty, left-aligned cell.
                    If IsNumeric(rdr.Item(Idx).ToString) Then
                        buf += "<td  align=""right"">" & rdr.Item(Idx).ToString & "</td>"
                    Else
                        buf += "<td>" & rdr.Item(Idx).ToString & "</td>"
                    End If
                Next
                buf += "</tr>"
            End While
            rdr.Close()
        End If

        buf += "</table>"

        ' Fine tabella

        buf += "<p><font size=""1"">Realizzazione: Studio Esempio di Mario Rossi </font></p>"

        buf += "</body>"

        buf += "</html>"

        Return buf
    End Function
    ' Creazione del Codice A BARRE in immagini 
    '   ValueCodeBar Definisce il valore del     codice a barre
    '   BarCodeImg Immagine del tipo "code 128" modificabile dalle impostazioni
    '              di Windows (icone del desktop)
    '   FileName Indica il FILE dove esportare (nel formato ".JPG" oppure nel formato 
    '            ".BMP" oppure nel formato ".PNG")
    Private Function CatturaBarCodeImg(ByVal ValueCodeBar As String, ByVal BarCodeImg As Image, Optional ByVal FileName As String = Nothing)
        Try
            Dim target As New Bitmap((BarCodeImg.Width + 30), (BarCodeImg.Height + 30))
            Dim g As Graphics = Graphics.FromImage(target)

            Dim Carattere As New Font(FontFamily.GenericMonospace, 10)
            g.DrawImage(BarCodeImg, New Point(15, 0))
            ' The text starts at x 0, 5 pixels below the barcode: a 200x60 barcode gives a 230x90
            ' bitmap with the text at y 65.
            g.DrawString(ValueCodeBar, Carattere, Brushes.Black, 0, (BarCodeImg.Height + 5))
            Carattere.Dispose() : g.Dispose()
            BarCodeImg = target
            Dim estensione_file As String = Nothing
            ' A FileName of Nothing or "" skips saving, because VB compares Nothing with a string
            ' as an empty string.
            If FileName <> Nothing Then
                Dim estensione As String = FileName.Substring(FileName.Length - 4, 4)
                ' The last four characters are matched case-sensitively. "etichetta.png" is saved
                ' under that name, while "etichetta" becomes "etichetta.jpg" and "etichetta.PNG"
                ' becomes "etichetta.PNG.jpg". For the three listed extensions estensione_file
                ' stays Nothing, so nothing is appended.
                Select Case estensione
                    Case ".jpg"

                    Case ".bmp"

                    Case ".png"

                    Case Else
                        estensione_file = ".jpg"
                End Select
                FileName += estensione_file
                BarCodeImg.Save(FileName)
            End If
            Return BarCodeImg
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Gives Risultato as a percentage of Valore: Valore 80 with Risultato 20 gives 25. A Valore of
    ''' zero returns 0 instead of dividing; a negative Valore is divided normally.
    ''' </summary>
    Public Function CalcolaPerc(ByVal Valore As Decimal, ByVal Risultato As Decimal) As Single
        Dim rTorno As Single = 0
        If Valore = 0 Then Return 0
        rTorno = (Risultato / Valore) * 100
        Return rTorno
    End Function

End Module
