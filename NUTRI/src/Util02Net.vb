Option Explicit On
Option Strict On
Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Shared helpers for Windows Forms screens: loading OleDb reader rows into ListView controls,
''' summing, formatting and exporting list columns, converting dates and amounts between display and
''' storage text, and filling combo boxes from the shared connection mConny.cn.
''' </summary>
Module Util02Net

    ''' <summary>
    ''' Builds a numeric format string with thousands grouping: giEuro(2) gives "##,##0.00", while
    ''' giEuro(0) gives "##,##0", because DecStr stays unset and adds nothing when NDecimali is zero
    ''' or less.
    ''' </summary>
    Public Function giEuro(Optional ByVal NDecimali As Integer = 2) As String
        Dim DecStr As String
        If NDecimali > 0 Then DecStr = "." & StrDup(NDecimali, "0")
        giEuro = "##,##0" & DecStr
    End Function

    ''' <summary>
    ''' Same pattern as giEuro but with three decimals by default, so giNumDec() gives "##,##0.000".
    ''' </summary>
    Public Function giNumDec(Optional ByVal NDecimali As Integer = 3) As String
        Dim DecStr As String
        If NDecimali > 0 Then DecStr = "." & StrDup(NDecimali, "0")
        giNumDec = "##,##0" & DecStr
    End Function


    ''' <summary>
    ''' Computes where to draw the image at path so that it fits an area wArea wide and hArea tall
    ''' without distortion, centred along the axis with spare room. The file is opened only to read
    ''' its size, and the bitmap is released before returning.
    ''' </summary>
    Public Function ProporzionaImg(ByVal path As String, ByVal hArea As Single, ByVal wArea As Single) As RectangleF
        Dim img As New System.Drawing.Bitmap(path)
        Dim w, h As Single
        Dim rd As New RectangleF

        ' First assumes the image fills the full height, so w is the width that would need.
        ' Example: a 400x200 image in a 150x100 area gives ratio 2 and w = 200.
        Dim aspectRatio As Single = CSng(img.Width / img.Height)
        w = aspectRatio * hArea

        ' The image is too wide for the area, so it is fitted to the width instead. In the example
        ' h = 0.5 * 150 = 75, giving a 150x75 rectangle at Y = (100 - 75) / 2 = 12.5.
        If w > wArea Then
            aspectRatio = CSng(img.Height / img.Width)
            h = aspectRatio * wArea
            rd.Width = wArea
            rd.Height = h
            rd.X = 0
            rd.Y = (hArea - h) / 2
        Else
            ' Fits by height. A 100x200 image in the same 150x100 area gives w = 50, so the result
            ' is a 50x100 rectangle at X = (150 - 50) / 2 = 50.
            rd.Width = w
            rd.Height = hArea
            rd.X = (wArea - w) / 2
            rd.Y = 0
        End If
        img.Dispose()
        Return rd
    End Function

    ''' <summary>
    ''' Saves a copy of the bitmap as a 24-bit BMP file. The source bitmap is not disposed here and
    ''' stays owned by the caller.
    ''' </summary>
    Public Sub saveBmp32ToBmp24(ByVal Img32 As System.Drawing.Bitmap, ByVal pathFileName As String)
        Dim img As New System.Drawing.Bitmap(Img32.Width, Img32.Height, Imaging.PixelFormat.Format24bppRgb)
        Dim Mr As New Rectangle(0, 0, Img32.Width, Img32.Height)

        img.Dispose()
        ' Clone with a different pixel format converts the pixels and drops the alpha channel of
        ' the 32-bit source.
        img = Img32.Clone(Mr, Imaging.PixelFormat.Format24bppRgb)
        img.Save(pathFileName, Imaging.ImageFormat.Bmp)
        img.Dispose()
    End Sub

    ''' <summary>
    ''' Extra pixels added to measured text widths in the list loaders and in ResizeColumns.
    ''' </summary>
    Public Const WidthMargin = 10
    Public Const giDataUSA = "MM/dd/yyyy"
    Public Const giData = "dd/MM/yyyy"
    ''' <summary>
    ''' Blank placeholder laid out like dd/MM/yyyy, with spaces where the digits go.
    ''' </summary>
    Public Const giDataBlanck = "  /  /    "
    Public Const giEuro_ = "##,##0.00"
    Public Const giEuroPA = "####0.00"
    Public Const giOra = "hh:mm"
    ''' <summary>
    ''' Text that FormattaImpOnList writes into empty amount cells.
    ''' </summary>
    Public Const giImportoBlank = "0,00"
    ''' <summary>
    ''' Image index meaning no icon; CaricaListaAdd passes it to new items.
    ''' </summary>
    Public Const NO_ICO = -1
    ''' <summary>
    ''' Factor used by cPixelToCm, so 100 pixels give 2.6458333.
    ''' </summary>
    Public Const PIXEL_TO_CM = 0.026458333
    Public Function cPixelToCm(ByVal Pixel As Integer) As Double
        cPixelToCm = Pixel * PIXEL_TO_CM
    End Function
    ''' <summary>
    ''' Uses its own factor of 0.03, so 100 pixels give 3.0 here, against about 2.65 from
    ''' cPixelToCm.
    ''' </summary>
    Public Function PixelToCm(ByVal px As Integer) As Single
        PixelToCm = CSng(30 * px / 1000)
    End Function

    ''' <summary>
    ''' Stripes the list: items at even indexes get color1 and odd ones get color2. Each subitem
    ''' copies its row colour so the stripe covers every column, even when subitems are drawn with
    ''' their own style.
    ''' </summary>
    Public Sub PaintAlternatingBackColor(ByVal lvw As ListView, ByVal color1 As Color, ByVal color2 As Color)
        For Each lvwItem As ListViewItem In lvw.Items
            If lvwItem.Index Mod 2 = 0 Then
                lvwItem.BackColor = color1
            Else
                lvwItem.BackColor = color2
            End If
            For Each lvwSubItem As ListViewItem.ListViewSubItem In lvwItem.SubItems
                lvwSubItem.BackColor = lvwItem.BackColor
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the largest numeric value in column Colonna. The running maximum starts at 0, so an
    ''' empty list, or a column holding only negative values, returns 0. CDbl throws on any cell
    ''' text it cannot parse, and a row with fewer than Colonna + 1 subitems throws on the index.
    ''' </summary>
    Function MaxValueLista(ByVal lvw As ListView, ByVal Colonna As Integer) As Decimal
        Dim i As Integer
        Dim max As Double
        max = 0
        For i = 0 To lvw.Items.Count - 1
            If CDbl(lvw.Items(i).SubItems(Colonna).Text) > max Then
                max = CDbl(lvw.Items(i).SubItems(Colonna).Text)
            End If
        Next
        MaxValueLista = CDec(max)
    End Function


    ''' <summary>
    ''' Turns a comma-separated list of codes into a quoted SQL list, so "A01, B02" becomes
    ''' "'A01','B02'". Quotes are doubled first, then each comma becomes ',' and finally all spaces
    ''' are removed, including any spaces inside a code.
    ''' </summary>
    Public Function getCodCheckedCombo(ByVal Dati As String) As String
        Dim Tmp As String
        Tmp = Dati.Replace("'", "''")
        Tmp = Tmp.Replace(",", "','")
        Tmp = Tmp.Replace(" ", "")
        getCodCheckedCombo = "'" & Tmp & "'"
    End Function

    'Funzione che elenca gli elementi della lista selezionati in funzione della colonna clchelencata
    Public Function GetCodChechedListaTxT(ByVal lvw As ListView) As String
        Dim Id As Decimal
        Dim Cod As String
        Dim Cont As Integer
        Dim SqlStrCod As String
        Cont = 0
        GetCodChechedListaTxT = ""
        Id = 0
        SqlStrCod = ""
        Cod = ""
        ' The text of each checked item is quoted, with inner quotes doubled, and the items are
        ' joined with ", ". For example, checked items A and O'B give "'A', 'O''B'". With nothing
        ' checked the result is an empty string.
        If lvw.CheckedItems.Count > 0 Then
            SqlStrCod = "'" & lvw.CheckedItems.Item(0).Text.Replace("'", "''") & "'"
            For Cont = 1 To lvw.CheckedItems.Count - 1
                SqlStrCod = SqlStrCod & ", '" & lvw.CheckedItems.Item(Cont).Text.Replace("'", "''") & "'"
            Next
        End If
        GetCodChechedListaTxT = SqlStrCod
    End Function

    'Funzione che restituisce lo sum della colonna passta come parametro
    Public Function TotImpListaDbl(ByVal lvw As ListView, ByVal Colonna As Integer) As Double
        Dim i As Integer
        ' Sums only the cells that IsNumeric accepts and skips blank or text cells. Parsing
        ' follows the current culture, so "1,5" counts as 1.5 under a culture that uses a comma as
        ' the decimal sign.
        TotImpListaDbl = 0
        For i = 0 To lvw.Items.Count - 1
            If IsNumeric(lvw.Items(i).SubItems(Colonna).Text) Then
                TotImpListaDbl += CDbl(lvw.Items(i).SubItems(Colonna).Text)
            End If
        Next
    End Function

    'Funzione che restituisce lo sum della colonna passata come parametro
    Public Function TotImpLista(ByVal lvw As ListView, ByVal Colonna As Integer) As Decimal
        ' Decimal version of TotImpListaDbl, which keeps amounts in base 10. Rows "10,50", "abc"
        ' and "2" sum to 12.5 under a culture that uses a comma as the decimal sign.
        Dim i As Integer
        TotImpLista = 0D
        For i = 0 To lvw.Items.Count - 1
            If IsNumeric(lvw.Items(i).SubItems(Colonna).Text) Then
                TotImpLista += CDec(lvw.Items(i).SubItems(Colonna).Text)
            End If
        Next
    End Function
    ''' <summary>
    ''' Same sum as TotImpLista, with the parameters in the opposite order.
    ''' </summary>
    Public Function TotImpLista2(ByVal Colonna As Integer, ByVal lvw As ListView) As Decimal
        Dim i As Integer
        TotImpLista2 = 0D
        For i = 0 To lvw.Items.Count - 1
            If IsNumeric(lvw.Items(i).SubItems(Colonna).Text) Then
                TotImpLista2 += CDec(lvw.Items(i).SubItems(Colonna).Text)
            End If
        Next
    End Function
    ''' <summary>
    ''' Fills lvw from the reader: field 0 becomes the item text and the remaining fields become its
    ''' subitems, in order. When Dinamico is True the columns are rebuilt from the field names.
    ''' Otherwise the existing columns must number at least FieldCount, or the width checks index
    ''' past the end.
    ''' </summary>
    Public Sub CaricaListaold(ByVal lvw As ListView, ByVal rec As OleDbDataReader, ByVal Dinamico As Boolean, ByVal iconIndex As Integer)
        ' ATTENZIONE PER FUNZIONARE NELLA ENUMERAZIONE DEI CAMPI DEL RECORSET DEVE PRESERENTARE IL PRIMO E IL SECONDO CAMPO COME DATI DA MANIPOLARE
        ' I DUE RIMANENTI PER POSIZIONALITà COSì PER UN ZOOM PER ESEMPIO DEVO METTERE CODICE DESCRIIZIONE;TIPO;NOTE
        '                                                             0             1               2      3    4
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem  'Inserisco gli item di 2 colonne
        Dim g As Graphics
        Dim Largh As Integer
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        lvw.BeginUpdate()
        lvw.Items.Clear()
        If Dinamico Then
            lvw.Columns.Clear()
            For i = 0 To rec.FieldCount - 1
                ' Each header starts as wide as its field name plus WidthMargin. Widths then only
                ' grow as rows are measured.
                Largh = CInt(g.MeasureString(rec.GetName(i), lvw.Font).Width) + WidthMargin
                lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Left)
            Next
        End If

        Do While rec.Read()
            If iconIndex >= 0 Then
                Item = lvw.Items.Add(rec.Item(0).ToString, iconIndex)
                Largh = CInt(g.MeasureString(rec.Item(0).ToString, lvw.Font).Width) + WidthMargin
                ' An icon takes room in column 0, so that case gets a second margin.
                Largh += WidthMargin
            Else
                Item = lvw.Items.Add(rec.Item(0).ToString)
                Largh = CInt(g.MeasureString(rec.Item(0).ToString, lvw.Font).Width) + WidthMargin
            End If
            ' Widens column 0 when the text of this row does not fit.
            If lvw.Columns(0).Width < Largh Then lvw.Columns(0).Width = Largh
            For i = 1 To rec.FieldCount - 1
                ' Null fields become empty subitems, so subitem positions stay aligned with the
                ' columns.
                If Not rec.IsDBNull(i) Then
                    Item.SubItems.Add(rec.Item(i).ToString)
                    Largh = CInt(g.MeasureString(rec.Item(i).ToString, lvw.Font).Width) + WidthMargin
                    If lvw.Columns(i).Width < Largh Then lvw.Columns(i).Width = Largh
                Else
                    Item.SubItems.Add("")
                End If
            Next
        Loop
        lvw.EndUpdate()
    End Sub

    ''' <summary>
    ''' Like CaricaListaold, but field 0 is kept hidden in each item's Tag, field 1 becomes the item
    ''' text and fields from 2 onward become subitems. Columns are built from field 1 on.
    ''' </summary>
    Public Sub CaricaListaTagold(ByVal lvw As ListView, ByVal rec As OleDbDataReader, ByVal Dinamico As Boolean, ByVal iconIndex As Integer)
        ' ATTENZIONE PER FUNZIONARE NELLA ENUMERAZIONE DEI CAMPI DEL RECORSET DEVE PRESERENTARE IL PRIMO E IL SECONDO CAMPO COME DATI DA MANIPOLARE
        ' I DUE RIMANENTI PER POSIZIONALITà COSì PER UN ZOOM PER ESEMPIO DEVO METTERE CODICE DESCRIIZIONE;TIPO;NOTE
        '                                                             0             1               2      3    4
        ' QUESTA SUB METTE NEL TAG DELLA LISTA IL CONTENUTO DEL CAMPO 0
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem  'Inserisco gli item di 2 colonne
        Dim g As Graphics
        Dim Largh As Integer
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        lvw.BeginUpdate()
        lvw.Items.Clear()
        If Dinamico Then
            lvw.Columns.Clear()
            For i = 1 To rec.FieldCount - 1
                Largh = CInt(g.MeasureString(rec.GetName(i), lvw.Font).Width) + WidthMargin
                lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Left)
            Next
        End If

        Do While rec.Read()
            If iconIndex >= 0 Then
                Item = lvw.Items.Add(rec.Item(1).ToString, iconIndex)
                Largh = CInt(g.MeasureString(rec.Item(1).ToString, lvw.Font).Width) + WidthMargin
                Largh += WidthMargin
            Else
                Item = lvw.Items.Add(rec.Item(1).ToString)
                Largh = CInt(g.MeasureString(rec.Item(1).ToString, lvw.Font).Width) + WidthMargin
            End If
            If lvw.Columns(0).Width < Largh Then lvw.Columns(0).Width = Largh
            Item.Tag = rec.Item(0).ToString
            ' Qua carico il secondo campo per far questo mi associo l'elemento 
            For i = 2 To rec.FieldCount - 1
                If Not rec.IsDBNull(i) Then
                    Item.SubItems.Add(rec.Item(i).ToString)
                    Largh = CInt(g.MeasureString(rec.Item(i).ToString, lvw.Font).Width) + WidthMargin
                    ' Field i is shown in column i - 1 because field 0 has no column, so field 2
                    ' lands in column 1.
                    If lvw.Columns(i - 1).Width < Largh Then lvw.Columns(i - 1).Width = Largh
                Else
                    Item.SubItems.Add("")
                End If
            Next
        Loop
        lvw.EndUpdate()
    End Sub


    ''' <summary>
    ''' Grouped variant: rows go into ListView groups keyed by the value of field CampoGruppo, with
    ''' TESTOGRUPPO followed by that value as the header. The group field gets no column.
    ''' </summary>
    Public Sub CaricaListaold(ByVal lvw As ListView, ByVal rec As OleDbDataReader, ByVal Dinamico As Boolean, ByVal iconIndex As Integer, ByVal CampoGruppo As String, Optional ByVal TESTOGRUPPO As String = "")
        ' ATTENZIONE PER FUNZIONARE NELLA ENUMERAZIONE DEI CAMPI DEL RECORSET DEVE PRESERENTARE IL PRIMO E IL SECONDO CAMPO COME DATI DA MANIPOLARE
        ' I DUE RIMANENTI PER POSIZIONALITà COSì PER UN ZOOM PER ESEMPIO DEVO METTERE CODICE DESCRIIZIONE;TIPO;NOTE
        '                                                             0             1               2      3    4
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem  'Inserisco gli item di 2 colonne
        Dim g As Graphics
        Dim Largh As Integer
        Dim Gruppo As String
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        Gruppo = ""
        lvw.BeginUpdate()
        lvw.Items.Clear()
        lvw.Groups.Clear()
        lvw.ShowGroups = True
        If Dinamico Then
            lvw.Columns.Clear()
            For i = 0 To rec.FieldCount - 1
                If rec.GetName(i) <> CampoGruppo Then
                    Largh = CInt(g.MeasureString(rec.GetName(i), lvw.Font).Width) + WidthMargin
                    lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Left)
                End If
            Next
        End If


        Do While rec.Read()
            ' A group is added only when the value differs from the previous row's value, so each
            ' group is created once only if the rows arrive sorted by CampoGruppo.
            If rec.Item(CampoGruppo).ToString <> Gruppo Then
                Gruppo = rec.Item(CampoGruppo).ToString
                lvw.Groups.Add(Gruppo, TESTOGRUPPO & Gruppo)
            End If
            If iconIndex >= 0 Then
                Item = lvw.Items.Add(rec.Item(0).ToString, iconIndex)
                Largh = CInt(g.MeasureString(rec.Item(0).ToString, lvw.Font).Width) + WidthMargin
                Largh += WidthMargin
            Else
                Item = lvw.Items.Add(rec.Item(0).ToString)
                Largh = CInt(g.MeasureString(rec.Item(0).ToString, lvw.Font).Width) + WidthMargin
            End If
            If lvw.Columns(0).Width < Largh Then lvw.Columns(0).Width = Largh
            ' Groups.Item(key) finds the group by its key, which is the raw group value without
            ' the TESTOGRUPPO prefix.
            Item.Group = lvw.Groups.Item(Gruppo)
            ' IndCol counts only the displayed fields, so it gives the column of field i after the
            ' group field is skipped. With fields Cod, Gruppo, Desc grouped on Gruppo, Desc (i =
            ' 2) goes to column 1.
            Dim IndCol As Integer = 0
            For i = 1 To rec.FieldCount - 1
                ' Carico solo le colonne non calcolate se non escludo altra colonna per riempire DGRIGLIA fallisce
                If rec.GetName(i) <> CampoGruppo Then
                    IndCol += 1
                    If Not rec.IsDBNull(i) Then
                        Item.SubItems.Add(rec.Item(i).ToString)
                        Largh = CInt(g.MeasureString(rec.Item(i).ToString, lvw.Font).Width) + WidthMargin
                        If lvw.Columns(IndCol).Width < Largh Then lvw.Columns(IndCol).Width = Largh
                    Else
                        Item.SubItems.Add("")
                    End If
                End If
            Next
        Loop
        lvw.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sizes each column to its content first, then widens any column whose header text plus
    ''' WidthMargin is wider still.
    ''' </summary>
    Public Sub ResizeColumns(ByVal lvw As ListView)
        Dim i As Integer
        Dim g As Graphics
        Dim Largh As Integer
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        lvw.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        For i = 0 To lvw.Columns.Count - 1
            Largh = CInt(g.MeasureString(lvw.Columns.Item(i).Text, lvw.Font).Width) + WidthMargin
            If lvw.Columns(i).Width < Largh Then lvw.Columns(i).Width = Largh
        Next
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Exports the list as semicolon-separated text: a header line of column titles, then one line
    ''' per item, each ending in CRLF, while prg follows the row count. Every item needs at least as
    ''' many subitems as there are columns. Cell text is written as is, with no quoting.
    ''' </summary>
    Public Function EsportLista(ByVal lvw As ListView, ByVal prg As ProgressBar) As String
        Dim Stringa As String
        Dim ResultCount As Integer
        Dim c As Integer
        Dim i As Integer
        Stringa = ""
        prg.Value = 0
        ' prg.Value reaches Items.Count - 1 at most and is left there; an empty list leaves both
        ' Maximum and Value at 0.
        prg.Maximum = lvw.Items.Count
        For c = 0 To lvw.Columns.Count - 1
            If c > 0 Then Stringa &= ";" ' Dopo la prima colonna significherà che dovrò mettere il carattere separatore
            Stringa &= lvw.Columns.Item(c).Text
        Next
        Stringa &= vbCrLf
        For ResultCount = 0 To lvw.Items.Count - 1
            With lvw.Items(ResultCount)
                For i = 0 To lvw.Columns.Count - 1
                    If i > 0 Then Stringa &= ";"
                    Stringa &= .SubItems(i).Text
                Next
            End With
            prg.Value = ResultCount
            Stringa &= vbCrLf
        Next
        Return Stringa
    End Function

    ''' <summary>
    ''' Same export for a status-strip progress bar. Line breaks inside a cell become spaces so each
    ''' item stays on one line, and the bar is reset to 0 at the end.
    ''' </summary>
    Public Function EsportLista(ByVal lvw As ListView, ByVal prg As ToolStripProgressBar) As String
        Dim Stringa As String
        Dim ResultCount As Integer
        Dim c As Integer
        Dim i As Integer
        Stringa = ""
        prg.Value = 0
        prg.Maximum = lvw.Items.Count
        For c = 0 To lvw.Columns.Count - 1
            If c > 0 Then Stringa &= ";" ' Dopo la prima colonna significherà che dovrò mettere il carattere separatore
            Stringa &= lvw.Columns.Item(c).Text
        Next
        Stringa &= vbCrLf
        For ResultCount = 0 To lvw.Items.Count - 1
            With lvw.Items(ResultCount)
                For i = 0 To lvw.Columns.Count - 1
                    If i > 0 Then Stringa &= ";"
                    Stringa &= .SubItems(i).Text.Replace(vbCrLf, " ")
                Next
            End With
            prg.Value = ResultCount
            Stringa &= vbCrLf
        Next
        prg.Value = 0
        Return Stringa
    End Function


    ''' <summary>
    ''' Shortcut for CaricaLista with the columns rebuilt from the reader and the other options left
    ''' at their defaults.
    ''' </summary>
    Public Sub CaricaListaDin(ByVal rec As OleDbDataReader, ByVal lvw As ListView, ByVal PGB As ProgressBar, ByVal iconIndex As Integer)
        CaricaLista(lvw, rec, True, iconIndex)
    End Sub

    ''' <summary>
    ''' Main loader. With Pulisci False the new rows are appended to the existing items, Check ticks
    ''' every loaded item, and tsslDescrizione, when given, shows which record is loading. Any
    ''' exception is shown in a message box and loading stops, keeping the rows added so far.
    ''' </summary>
    Public Sub CaricaLista(ByVal lvw As ListView, ByVal rec As OleDbDataReader, ByVal Dinamico As Boolean, ByVal iconIndex As Integer, Optional ByVal Pulisci As Boolean = True, Optional ByRef tsslDescrizione As ToolStripStatusLabel = Nothing, Optional ByVal Check As Boolean = False)
        ' ATTENZIONE PER FUNZIONARE NELLA ENUMERAZIONE DEI CAMPI DEL RECORSET DEVE PRESERENTARE IL PRIMO E IL SECONDO CAMPO COME DATI DA MANIPOLARE
        ' I DUE RIMANENTI PER POSIZIONALITà COSì PER UN ZOOM PER ESEMPIO DEVO METTERE CODICE DESCRIIZIONE;TIPO;NOTE
        '                                                             0             1               2      3    4
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem  'Inserisco gli item di 2 colonne
        Dim g As Graphics
        Dim Largh As Integer
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        lvw.BeginUpdate()
        If Pulisci Then lvw.Items.Clear()
        Try
            If Dinamico Then
                lvw.Columns.Clear()
                For i = 0 To rec.FieldCount - 1
                    Largh = CInt(g.MeasureString(rec.GetName(i), lvw.Font).Width) + WidthMargin
                    ' Text fields are left-aligned and every other type is right-aligned, judged
                    ' by the OLE DB type name the provider reports.
                    If rec.GetDataTypeName(i) = "DBTYPE_VARCHAR" Or rec.GetDataTypeName(i) = "DBTYPE_WVARCHAR" Or rec.GetDataTypeName(i) = "DBTYPE_WLONGVARCHAR" Then
                        lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Left)
                    Else
                        lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Right)
                    End If
                Next
            End If

            Do While rec.Read()
                If iconIndex >= 0 Then
                    Item = lvw.Items.Add(rec.Item(0).ToString, iconIndex)
                Else
                    Item = lvw.Items.Add(rec.Item(0).ToString)
                End If
                ' Each subitem is named after its column header, so Items.Find and lookups by name
                ' can locate a value by column title. With Dinamico False the list must already
                ' have at least FieldCount columns, because lvw.Columns(i) is read for every
                ' field.
                Item.SubItems(0).Name = lvw.Columns(0).Text
                If Check Then Item.Checked = True
                If Not IsNothing(tsslDescrizione) Then
                    tsslDescrizione.Text = "Caricamento record: " & Item.Text
                    ' DoEvents lets the status label repaint during a long load. It also processes
                    ' any other pending UI events while the list is still mid-update.
                    Application.DoEvents()
                End If
                For i = 1 To rec.FieldCount - 1
                    If Not rec.IsDBNull(i) Then
                        Item.SubItems.Add(rec.Item(i).ToString)
                    Else
                        Item.SubItems.Add("")
                    End If
                    Item.SubItems(i).Name = lvw.Columns(i).Text
                Next
            Loop
            ' ResizeColumns fits the widths after loading, so the header widths set above are only
            ' a starting point.
            ResizeColumns(lvw)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attenzione!")
        Finally
            ' EndUpdate and disposal of the measuring Graphics also run after an error, so the
            ' list does not stay frozen.
            lvw.EndUpdate()
            g.Dispose()
            If Not IsNothing(tsslDescrizione) Then
                tsslDescrizione.Text = ""
                ' The cursor is reset only in this branch, that is, only when a status label was
                ' passed.
                Cursor.Current = Cursors.Default
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Appends reader rows to lvw without touching its columns. Each item gets field 0 as both its
    ''' Name key and its text. With ChkEsist True, a row is skipped when an item or subitem already
    ''' carries that key as its Name.
    ''' </summary>
    Public Sub CaricaListaAdd(ByVal lvw As ListView, ByVal rec As OleDbDataReader, ByVal iconIndex As Integer, Optional ByVal ChkEsist As Boolean = False)
        ' ATTENZIONE PER FUNZIONARE NELLA ENUMERAZIONE DEI CAMPI DEL RECORSET DEVE PRESERENTARE IL PRIMO E IL SECONDO CAMPO COME DATI DA MANIPOLARE
        ' I DUE RIMANENTI PER POSIZIONALITà COSì PER UN ZOOM PER ESEMPIO DEVO METTERE CODICE DESCRIIZIONE;TIPO;NOTE
        '                                                             0             1               2      3    4
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem  'Inserisco gli item di 2 colonne
        Dim g As Graphics
        Dim Largh As Integer
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        lvw.BeginUpdate()
        Try
            If ChkEsist Then
                Do While rec.Read()
                    ' Find matches Name values, not the displayed text, so a duplicate is detected
                    ' only when an existing Name equals field 0.
                    If lvw.Items.Find(rec.Item(0).ToString, True).Length = 0 Then
                        If iconIndex >= 0 Then
                            Item = lvw.Items.Add(rec.Item(0).ToString, rec.Item(0).ToString, iconIndex)
                        Else
                            ' NO_ICO (-1) adds the item with no image.
                            Item = lvw.Items.Add(rec.Item(0).ToString, rec.Item(0).ToString, NO_ICO)
                        End If
                        For i = 1 To rec.FieldCount - 1
                            If Not rec.IsDBNull(i) Then
                                Item.SubItems.Add(rec.Item(i).ToString)
                            Else
                                Item.SubItems.Add("")
                            End If
                        Next
                    End If
                Loop
            Else
                Do While rec.Read()
                    If iconIndex >= 0 Then
                        Item = lvw.Items.Add(rec.Item(0).ToString, rec.Item(0).ToString, iconIndex)
                    Else
                        Item = lvw.Items.Add(rec.Item(0).ToString, rec.Item(0).ToString, NO_ICO)
                    End If
                    For i = 1 To rec.FieldCount - 1
                        If Not rec.IsDBNull(i) Then
                            Item.SubItems.Add(rec.Item(i).ToString)
                        Else
                            Item.SubItems.Add("")
                        End If
                    Next
                Loop
            End If
            ResizeColumns(lvw)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attenzione!")
        Finally
            lvw.EndUpdate()
            g.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Tooltip variant: each item's tooltip shows field CampoTooltipText, which must name a field
    ''' of the reader, and it appears only when lvw.ShowItemToolTips is True. Only the
    ''' DBTYPE_VARCHAR type name gets left alignment. The wait cursor shows during the load.
    ''' </summary>
    Public Sub CaricaLista(ByVal lvw As ListView, ByVal rec As OleDbDataReader, ByVal Dinamico As Boolean, ByVal CampoTooltipText As String, ByVal iconIndex As Integer)
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem  'Inserisco gli item di 2 colonne
        Dim g As Graphics
        Dim Largh As Integer
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        Cursor.Current = Cursors.WaitCursor
        lvw.BeginUpdate()
        lvw.Items.Clear()
        If Dinamico Then
            lvw.Columns.Clear()
            For i = 0 To rec.FieldCount - 1
                Largh = CInt(g.MeasureString(rec.GetName(i), lvw.Font).Width) + WidthMargin
                If rec.GetDataTypeName(i) = "DBTYPE_VARCHAR" Then
                    lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Left)
                Else
                    lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Right)
                End If
            Next
        End If

        Do While rec.Read()
            If iconIndex >= 0 Then
                Item = lvw.Items.Add(rec.Item(0).ToString, iconIndex)
            Else
                Item = lvw.Items.Add(rec.Item(0).ToString)
            End If
            If lvw.Columns(0).Width < Largh Then lvw.Columns(0).Width = Largh
            Item.ToolTipText = rec.Item(CampoTooltipText).ToString
            For i = 1 To rec.FieldCount - 1
                If Not rec.IsDBNull(i) Then
                    Item.SubItems.Add(rec.Item(i).ToString)
                Else
                    Item.SubItems.Add("")
                End If
            Next
        Loop
        ResizeColumns(lvw)
        lvw.EndUpdate()
        g.Dispose()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Tag variant: field 0 goes into the item's Tag, field 1 is the item text and later fields
    ''' become subitems. A Nothing reader returns before the list is touched.
    ''' </summary>
    Public Sub CaricaListaTag(ByVal lvw As ListView, ByVal rec As OleDbDataReader, ByVal Dinamico As Boolean, ByVal iconIndex As Integer)
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem  'Inserisco gli item di 2 colonne
        Dim g As Graphics
        Dim Largh As Integer
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        If rec Is Nothing Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        lvw.BeginUpdate()
        lvw.Items.Clear()
        If Dinamico Then
            lvw.Columns.Clear()
            ' Columns start from field 1 because field 0 is held only in the Tag.
            For i = 1 To rec.FieldCount - 1
                Largh = CInt(g.MeasureString(rec.GetName(i), lvw.Font).Width) + WidthMargin
                If rec.GetDataTypeName(i) = "DBTYPE_VARCHAR" Then
                    lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Left)
                Else
                    lvw.Columns.Add(rec.GetName(i), Largh, HorizontalAlignment.Right)
                End If
            Next
        End If

        Do While rec.Read()
            If iconIndex >= 0 Then
                Item = lvw.Items.Add(rec.Item(1).ToString, iconIndex)
            Else
                Item = lvw.Items.Add(rec.Item(1).ToString)
            End If
            If lvw.Columns(0).Width < Largh Then lvw.Columns(0).Width = Largh
            Item.Tag = rec.Item(0).ToString
            For i = 2 To rec.FieldCount - 1
                If Not rec.IsDBNull(i) Then
                    Item.SubItems.Add(rec.Item(i).ToString)
                Else
                    Item.SubItems.Add("")
                End If
            Next
        Loop
        ResizeColumns(lvw)
        lvw.EndUpdate()
        g.Dispose()
        Cursor.Current = Cursors.Default
    End Sub

    'SULLA COLONNA SPECIFICATA (CAMPOGRUPPO) VIENE FATTO IL RAGROUP EX ROW DISPLAY
    Public Sub CaricaLista(ByVal lvw As ListView, ByVal rec As OleDbDataReader, ByVal Dinamico As Boolean, ByVal iconIndex As Integer, ByVal CampoGruppo As String, Optional ByVal TESTOGRUPPO As String = "", Optional ByVal CampoTooltipText As String = "", Optional ByVal GruppiOrdinati As Boolean = False)
        ' ATTENZIONE PER FUNZIONARE NELLA ENUMERAZIONE DEI CAMPI DEL RECORSET DEVE PRESERENTARE IL PRIMO E IL SECONDO CAMPO COME DATI DA MANIPOLARE
        ' I DUE RIMANENTI PER POSIZIONALITà COSì PER UN ZOOM PER ESEMPIO DEVO METTERE CODICE DESCRIIZIONE;TIPO;NOTE
        '                                                             0             1               2      3    4
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem  'Inserisco gli item di 2 colonne
        Dim g As Graphics
        Dim Largh As Integer
        Dim Gruppo As String
        g = lvw.CreateGraphics() ' Need a graphic on which to measure
        Largh = 0
        Gruppo = ""
        Cursor.Current = Cursors.WaitCursor
        lvw.BeginUpdate()
        lvw.Items.Clear()
        lvw.Groups.Clear()
        lvw.ShowGroups = True

        ' The group field is left out of the columns; widths are set by ResizeColumns at the end.
        If Dinamico Then
            lvw.Columns.Clear()
            For i = 0 To rec.FieldCount - 1
                If rec.GetName(i) <> CampoGruppo Then
                    If rec.GetDataTypeName(i) = "DBTYPE_VARCHAR" Then
                        lvw.Columns.Add(rec.GetName(i), HorizontalAlignment.Left)
                    Else
                        lvw.Columns.Add(rec.GetName(i), HorizontalAlignment.Right)
                    End If
                End If
            Next
        End If


        Do While rec.Read()
            ' Groups(key) returns Nothing for an unknown key, so each group is created once
            ' whatever the row order.
            If IsNothing(lvw.Groups(rec.Item(CampoGruppo).ToString)) Then
                Gruppo = rec.Item(CampoGruppo).ToString
                If Not GruppiOrdinati Then
                    lvw.Groups.Add(Gruppo, TESTOGRUPPO & Gruppo)
                Else
                    Dim Grp As ListViewGroup = New ListViewGroup(Gruppo, TESTOGRUPPO & Gruppo)
                    Dim k As Integer = 0
                    For k = 0 To lvw.Groups.Count - 1
                        ' String > uses binary comparison under the default Option Compare, so
                        ' uppercase letters sort before lowercase ones.
                        If lvw.Groups(k).Header > Grp.Header Then
                            Exit For
                        End If
                    Next
                    lvw.Groups.Insert(k, Grp)
                End If
            End If
            If iconIndex >= 0 Then
                Item = lvw.Items.Add(rec.Item(0).ToString, iconIndex)
            Else
                Item = lvw.Items.Add(rec.Item(0).ToString)
            End If
            If lvw.Columns(0).Width < Largh Then lvw.Columns(0).Width = Largh
            ' The tooltip is filled only when a field name is given, and that name must exist in
            ' the reader.
            If CampoTooltipText <> "" Then Item.ToolTipText = rec.Item(CampoTooltipText).ToString
            'Aggiungo l'elemento nel gruppo
            Item.Group = lvw.Groups(rec.Item(CampoGruppo).ToString)
            Dim IndCol As Integer = 0
            For i = 1 To rec.FieldCount - 1
                ' Carico solo le colonne non calcolate se non escludo altra colonna per riempire DGRIGLIA fallisce
                If rec.GetName(i) <> CampoGruppo Then
                    IndCol += 1
                    If Not rec.IsDBNull(i) Then
                        Item.SubItems.Add(rec.Item(i).ToString)
                    Else
                        Item.SubItems.Add("")
                    End If
                End If
            Next
        Loop
        ResizeColumns(lvw)
        lvw.EndUpdate()
        g.Dispose()
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Turns an eight-character yyyyMMdd string into a Date. "20020201" is rebuilt as "01/02/2002"
    ''' and parsed by CDate, which reads it with the current culture's day and month order. Any
    ''' other trimmed length returns Nothing, which is Date.MinValue.
    ''' </summary>
    Public Function CYMDTODATE(ByRef YMD As String) As Date
        ' la YMD è una stringa che contiene la data formata senza separatori 20020201
        If YMD.Trim.Length = 8 Then
            CYMDTODATE = CDate(Mid(YMD, 7, 2) & "/" & Mid(YMD, 5, 2) & "/" & Left(YMD, 4))
        Else
            CYMDTODATE = Nothing
        End If
    End Function

    Public Function CDATETOYMD(ByVal DMY As String) As String
        ' La Funzione fa esattamente il contrario della funzione CYMDTODATE  converte la data in string anno 20020101, 20020131
        DMY = Format(CDate(DMY), giData)
        CDATETOYMD = Right(DMY, 4) & Mid(DMY, 4, 2) & Left(DMY, 2)
    End Function

    ' Questa Funzione legge dalla lista le date in special Format e le converte in modo da poter essere usate con una certa data 
    Public Sub ConveritiDateOnList(ByVal Ncol As Integer, ByVal lvw As ListView)
        Dim i As Integer
        lvw.BeginUpdate()
        ' Column 0 is converted with no length check, while other columns blank any cell that is
        ' not eight characters long. Converted dates are shown through CStr in the current
        ' culture's short date form, and date columns other than 0 are centred.
        If Ncol = 0 Then
            For i = 0 To lvw.Items.Count - 1
                lvw.Items(i).Text = CStr(CYMDTODATE(lvw.Items(i).Text))
            Next
        Else
            For i = 0 To lvw.Items.Count - 1
                If Len(lvw.Items(i).SubItems(Ncol).Text) = 8 Then
                    lvw.Items(i).SubItems(Ncol).Text = CStr(CYMDTODATE(lvw.Items(i).SubItems(Ncol).Text))
                Else
                    lvw.Items(i).SubItems(Ncol).Text = ""
                End If
            Next
            lvw.Columns(Ncol).TextAlign = HorizontalAlignment.Center
        End If
        lvw.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvw.EndUpdate()
    End Sub

    ''' <summary>
    ''' Rewrites a column's text through CDbl, so each value is re-rendered in the current culture's
    ''' number form. Empty cells outside column 0 become "0", while an empty or non-numeric cell in
    ''' column 0 throws.
    ''' </summary>
    Public Sub ConveritiImpDBOnList(ByVal Ncol As Integer, ByVal lvw As ListView)
        Dim i As Integer
        If Ncol = 0 Then
            For i = 0 To lvw.Items.Count - 1
                lvw.Items(i).Text = CStr(CDbl(lvw.Items(i).Text))
            Next
        Else
            For i = 0 To lvw.Items.Count - 1
                If Len(lvw.Items(i).SubItems(Ncol).Text) > 0 Then
                    lvw.Items(i).SubItems(Ncol).Text = CDbl(lvw.Items(i).SubItems(Ncol).Text).ToString
                Else
                    lvw.Items(i).SubItems(Ncol).Text = "0"
                End If
            Next
            lvw.Columns(Ncol).TextAlign = HorizontalAlignment.Left
        End If
    End Sub

    ''' <summary>
    ''' Formats a column as a two-decimal amount with thousands grouping through giEuro(2), with
    ''' separators following the current culture, so 1234.5 shows as 1.234,50 under an Italian
    ''' culture. Empty cells outside column 0 become giImportoBlank, and the column is
    ''' right-aligned.
    ''' </summary>
    Public Sub FormattaImpOnList(ByVal Ncol As Integer, ByVal lvw As ListView)
        Dim i As Integer
        lvw.BeginUpdate()
        If Ncol = 0 Then
            For i = 0 To lvw.Items.Count - 1
                lvw.Items(i).Text = Format(CDbl(lvw.Items(i).Text), giEuro(2))
            Next
        Else
            For i = 0 To lvw.Items.Count - 1
                If Len(lvw.Items(i).SubItems(Ncol).Text) > 0 Then
                    lvw.Items(i).SubItems(Ncol).Text = Format(CDbl(lvw.Items(i).SubItems(Ncol).Text), giEuro(2))
                Else
                    lvw.Items(i).SubItems(Ncol).Text = giImportoBlank
                End If
            Next
            lvw.Columns(Ncol).TextAlign = HorizontalAlignment.Right
        End If
        lvw.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvw.EndUpdate()
    End Sub


    ''' <summary>
    ''' Column 0 colours the whole item. Other columns colour a single subitem, and that colour
    ''' shows only when the item's UseItemStyleForSubItems is False.
    ''' </summary>
    Public Sub SetColorColumnOnList(ByVal lvw As ListView, ByVal Ncol As Integer, ByVal BColor As Color)
        Dim i As Integer
        lvw.BeginUpdate()
        If Ncol = 0 Then
            For i = 0 To lvw.Items.Count - 1
                lvw.Items(i).BackColor = BColor
            Next
        Else
            For i = 0 To lvw.Items.Count - 1
                lvw.Items(i).SubItems(Ncol).BackColor = BColor
            Next
        End If
        lvw.EndUpdate()
        lvw.Refresh()
    End Sub


    ' Funzione che prende una stringa con separatore , rimpiazzandolo con .
    '
    Public Function CCurDB(ByVal Value As String) As String
        Dim cn As Integer
        ' Only the first comma becomes a dot, so "1234,56" gives "1234.56". Text with no comma is
        ' returned unchanged.
        cn = InStr(Value, ",")
        If cn > 0 Then
            CCurDB = Left(Value, cn - 1) & "." & Right(Value, Len(Value) - cn)
        Else
            CCurDB = Value
        End If
    End Function

    ' Funzione di rimpiazzo generico di caratteri in una stringa  es. ("ciao @ amore","@","e") torna "ciao e amore"
    Public Function RplChrToStr(ByVal Str As String, ByVal Chr1 As String, ByVal Chr2 As String) As String
        Dim cn As Integer
        cn = -1
        Dim TM As String
        ' Replaces every occurrence of Chr1, not just the first one. An empty Chr1 makes
        ' String.Replace throw.
        TM = Str
        TM = TM.Replace(Chr1, Chr2)
        RplChrToStr = TM
    End Function

    ''' <summary>
    ''' Writes an amount as Italian words for each nonzero digit, followed by a slash and the two
    ''' cent digits. The amount times 100 is turned into text; its last two characters are the cents
    ''' and the rest are the integer digits. Each digit is translated by its place value counted
    ''' from the right, so 305 gives TRECENTO, nothing for the 0, then CINQUE, and the result is
    ''' "TRECENTOCINQUE/00".
    ''' </summary>
    Public Function ImpToLet(ByVal Importo As Single) As String
        Dim I As Integer
        Dim Str As String
        Dim Dec As String
        Dim Cifre As String
        'Inizializzazione Variabile Stringa Carattere Singolo con 
        '  parte decimale
        Str = ""
        '  Rimozione Parte Decimale
        Cifre = CStr((Importo * 100)).PadLeft(2, "0"c)
        Dec = Right(Cifre, 2)
        'Rimozione Parte Intera
        Cifre = Left(Cifre, Len(Cifre) - 2)
        '  Lavorazione Parte Intera
        For I = 0 To Cifre.Length - 1
            ' Cifre.Length - (I + 1) is the digit's place, from 0 for units up to 5 for hundreds
            ' of thousands. A zero digit, or a digit at place 6 or above, adds nothing.
            Select Case Cifre(I)
                Case "1"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "UNO"
                        Case 1
                            Str = Str & "DIECI"
                        Case 2
                            Str = Str & "CENTO"
                        Case 3
                            Str = Str & "MILLE"
                        Case 4
                            Str = Str & "DIECIMILA"
                        Case 5
                            Str = Str & "CENTOMILA"
                    End Select
                Case "2"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "DUE"
                        Case 1
                            Str = Str & "VENTI"
                        Case 2
                            Str = Str & "DUECENTO"
                        Case 3
                            Str = Str & "DUEMILA"
                        Case 4
                            Str = Str & "VENTIMILA"
                        Case 5
                            Str = Str & "DUECENTOMILA"
                    End Select
                Case "3"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "TRE"
                        Case 1
                            Str = Str & "TRENTA"
                        Case 2
                            Str = Str & "TRECENTO"
                        Case 3
                            Str = Str & "TREMILA"
                        Case 4
                            Str = Str & "TRENTAMILA"
                        Case 5
                            Str = Str & "TRECENTOMILA"
                    End Select
                Case "4"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "QUATTRO"
                        Case 1
                            Str = Str & "QUARANTA"
                        Case 2
                            Str = Str & "QUATTROCENTO"
                        Case 3
                            Str = Str & "QUATTROMILA"
                        Case 4
                            Str = Str & "QUARANTAMILA"
                        Case 5
                            Str = Str & "QUATTROCENTOMILA"
                    End Select
                Case "5"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "CINQUE"
                        Case 1
                            Str = Str & "CINQUANTA"
                        Case 2
                            Str = Str & "CINQUECENTO"
                        Case 3
                            Str = Str & "CINQUEMILA"
                        Case 4
                            Str = Str & "CINQUANTAMILA"
                        Case 5
                            Str = Str & "CINQUECENTOMILA"
                    End Select
                Case "6"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "SEI"
                        Case 1
                            Str = Str & "SESSANTA"
                        Case 2
                            Str = Str & "SEICENTO"
                        Case 3
                            Str = Str & "SEIMILA"
                        Case 4
                            Str = Str & "SESSANTAMILA"
                        Case 5
                            Str = Str & "SEICENTOMILA"
                    End Select
                Case "7"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "SETTE"
                        Case 1
                            Str = Str & "SETTANTA"
                        Case 2
                            Str = Str & "SETTECENTO"
                        Case 3
                            Str = Str & "SETTEMILA"
                        Case 4
                            Str = Str & "SETTANTAMILA"
                        Case 5
                            Str = Str & "SETTECENTOMILA"
                    End Select
                Case "8"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "OTTO"
                        Case 1
                            Str = Str & "OTTANTA"
                        Case 2
                            Str = Str & "OTTOCENTO"
                        Case 3
                            Str = Str & "OTTOMILA"
                        Case 4
                            Str = Str & "OTTANTAMILA"
                        Case 5
                            Str = Str & "OTTOCENTOMILA"
                    End Select
                Case "9"c
                    Select Case Cifre.Length - (I + 1)
                        Case 0
                            Str = Str & "NOVE"
                        Case 1
                            Str = Str & "NOVANTA"
                        Case 2
                            Str = Str & "NOVECENTO"
                        Case 3
                            Str = Str & "NOVEMILA"
                        Case 4
                            Str = Str & "NOVANTAMILA"
                        Case 5
                            Str = Str & "NOVECENTOMILA"
                    End Select
            End Select
            'Chiave Parte Intera
        Next I
        'Chiave Completa
        ImpToLet = Str & "/" & Dec
    End Function

    ''' <summary>
    ''' Zero-padded 24-hour time, so 9:05 in the morning gives "09:05" and 21:30 gives "21:30".
    ''' </summary>
    Public Function CTimeToString(ByVal Value As Date) As String
        Dim str As String
        str = ""
        str = Value.Hour.ToString("00") & ":" & Value.Minute.ToString("00")
        Return str
    End Function
    ''' <summary>
    ''' Binds a prepared list to the combo. Its items must expose Nome and Id properties, used as
    ''' the shown text and the returned value. An empty list leaves the combo's current binding
    ''' unchanged.
    ''' </summary>
    Public Sub GetParametro(ByRef cmbDati As ComboBox, ByVal Tabella As ArrayList)
        If Tabella.Count > 0 Then
            cmbDati.DataSource = Tabella
            cmbDati.DisplayMember = "Nome"
            cmbDati.ValueMember = "Id"
        End If
    End Sub
    ''' <summary>
    ''' Fills the combo from any query that returns Descrizione and IDKEY columns, using the shared
    ''' connection mConny.cn, which is opened when closed and left open afterwards. ValIni, when not
    ''' empty, adds a first entry with that text and an empty Id.
    ''' </summary>
    Public Sub GetParametroSql(ByRef cmbDati As ComboBox, ByVal Sql As String, Optional ByVal ValIni As String = "")
        If mConny.cn.State = ConnectionState.Closed Then mConny.cn.Open()
        Dim Rec As OleDb.OleDbDataReader
        Dim CMD As OleDbCommand = New OleDbCommand(Sql, mConny.cn)
        Rec = CMD.ExecuteReader()
        Dim Elements As New ArrayList
        If ValIni <> "" Then Elements.Add(New ParametroStr(ValIni, ""))
        Do While Rec.Read
            Elements.Add(New ParametroStr(Rec.Item("Descrizione").ToString, Rec.Item("IDKEY").ToString))
        Loop
        If Elements.Count > 0 Then
            cmbDati.DataSource = Elements
            cmbDati.DisplayMember = "Nome"
            cmbDati.ValueMember = "Id"
        End If
        ' The reader is closed before returning, and the connection stays open.
        Rec.Close()
        CMD.Dispose()
    End Sub

    Public Sub GetParametro(ByRef cmbDati As ComboBox, ByVal Tabella As String)
        If mConny.cn.State = ConnectionState.Closed Then mConny.cn.Open()

        Dim Rec As OleDb.OleDbDataReader
        Dim Query As String
        ' The table name is wrapped in brackets with any ] doubled, so it is read as a single
        ' identifier. Rows come back ordered by description.
        Query = "SELECT IDKEY, DESCRIZIONE FROM [" & Replace(Tabella, "]", "]]") & "] ORDER BY DESCRIZIONE"

        Dim CMD As OleDbCommand = New OleDbCommand(Query, mConny.cn)
        Rec = CMD.ExecuteReader()

        Dim Elements As New ArrayList
        Do While Rec.Read
            Elements.Add(New ParametroStr(Rec.Item("Descrizione").ToString, Rec.Item("IDKEY").ToString))
        Loop
        If Elements.Count > 0 Then
            cmbDati.DataSource = Elements
            cmbDati.DisplayMember = "Nome"
            cmbDati.ValueMember = "Id"
        End If
        Rec.Close()
        CMD.Dispose()
    End Sub

    ''' <summary>
    ''' True for any four-character text that IsNumeric accepts, such as "2024"; the value is not
    ''' range-checked.
    ''' </summary>
    Public Function isYear(ByVal Valore As String) As Boolean
        If IsNumeric(Valore) AndAlso Valore.Length = 4 Then Return True
        Return False
    End Function
    Public Sub GetParametro(ByRef cmbDati As ComboBox, ByVal Tabella As String, ByVal FILTRO As String)
        If mConny.cn.State = ConnectionState.Closed Then mConny.cn.Open()
        Dim Rec As OleDb.OleDbDataReader
        Dim Query As String
        ' FILTRO is placed as written after WHERE, so it must be a complete condition in the
        ' provider's SQL syntax.
        Query = "SELECT IDKEY, DESCRIZIONE FROM [" & Replace(Tabella, "]", "]]") & "] WHERE " & FILTRO & " ORDER BY DESCRIZIONE"

        Dim CMD As OleDbCommand = New OleDbCommand(Query, mConny.cn)
        Rec = CMD.ExecuteReader()

        Dim Elements As New ArrayList
        Do While Rec.Read
            Elements.Add(New ParametroStr(Rec.Item("Descrizione").ToString, Rec.Item("IDKEY").ToString))
        Loop
        If Elements.Count > 0 Then
            cmbDati.DataSource = Elements
            cmbDati.DisplayMember = "Nome"
            cmbDati.ValueMember = "Id"
        End If
        Rec.Close()
        CMD.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True when the query yields at least one row. The connection is opened when closed
    ''' and left open. On an OleDbException the message is shown and the result stays at its
    ''' default, False.
    ''' </summary>
    Public Function ExistRec(ByVal Query As String, ByVal cn As OleDb.OleDbConnection) As Boolean
        Dim CMD As New OleDb.OleDbCommand(Query, cn)
        Dim dr As OleDb.OleDbDataReader
        If cn.State = ConnectionState.Closed Then cn.Open()
        Try
            dr = CMD.ExecuteReader
            ExistRec = dr.HasRows
            dr.Close()
        Catch sqlEx As OleDbException
            MsgBox(sqlEx.Message)
        Finally
            CMD.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Replaces Destinazione with a fresh copy of Origine, then copies every subitem Name onto the
    ''' copy, so lookups by name such as those set up by CaricaLista also work on it.
    ''' </summary>
    Public Sub ClonaListViewItem(ByVal Origine As ListViewItem, ByRef Destinazione As ListViewItem)
        Dim i As Integer
        Destinazione = DirectCast(Origine.Clone, ListViewItem)
        For i = 0 To Origine.SubItems.Count - 1
            Destinazione.SubItems(i).Name = Origine.SubItems(i).Name
        Next
    End Sub

    'Definisco la sorgente group sorter
    Public Class ListViewGroupSorter
        Implements System.Collections.IComparer
        ''' <summary>
        ''' The sort direction is fixed at construction. Any value other than Ascending, including
        ''' None, reverses the comparison.
        ''' </summary>
        Private order As SortOrder
        Public Sub New(ByVal theOrder As SortOrder)
            order = theOrder
        End Sub
        ''' <summary>
        ''' Compares groups by header with String.Compare, which is culture-sensitive, and treats
        ''' Nothing on either side as equal. Headers "A" and "B" give a negative result in ascending
        ''' order and a positive one otherwise.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            'Trasformo gli oggetti passati nel tipo della collezione.
            If x Is Nothing Or y Is Nothing Then
                Return 0
            End If
            Dim ReturnVal As Integer
            'Valore di confronto IComparer sull'header del gruppo
            ReturnVal = String.Compare(CType(x, ListViewGroup).Header, CType(y, ListViewGroup).Header)
            'Determino se aggiungere un segno '-' per il verso in caso di sort order discendente
            If order = SortOrder.Ascending Then
                Return ReturnVal
            Else
                Return -ReturnVal
            End If
        End Function
    End Class
    ''' <summary>
    ''' Highlights every row whose cell in column nColonna exactly equals Valore, colouring the item
    ''' and all its subitems. Other rows keep their colours, so earlier highlights are not cleared.
    ''' </summary>
    Public Sub EvidenceBackColorToList(ByVal lvw As ListView, ByVal color1 As Color, ByVal nColonna As Integer, ByVal Valore As String)
        For Each lvwItem As ListViewItem In lvw.Items
            If lvwItem.SubItems(nColonna).Text = Valore Then
                lvwItem.BackColor = color1

                For Each lvwSubItem As ListViewItem.ListViewSubItem In lvwItem.SubItems
                    lvwSubItem.BackColor = lvwItem.BackColor
                Next
            End If
        Next
    End Sub

End Module
