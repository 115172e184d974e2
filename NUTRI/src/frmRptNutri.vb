''' <summary>
''' Shows a prepared HTML report for a recipe, lets the user print or save it, and builds a
''' nutrition-table image from the recipe's totals. The caller must set Dati and Documento before
''' the form is shown, because the Load handler copies Documento into the browser and reads
''' Dati.Nome. Button1 draws values onto a template picture and puts the result in pctTabella, which
''' btnSalvaTb then writes to disk. Both save handlers reconfigure the shared sfdSalva dialog each
''' time.
''' </summary>
Public Class frmRptNutri

    ''' <summary>
    ''' Runs once at load, so changing Documento afterwards does not update the browser.
    ''' </summary>
    Private Sub frmRptNutri_Load(sender As Object, e As EventArgs) Handles Me.Load
        wbAnteprima.DocumentText = Documento
        ' A recipe with an empty name collapses Panel2, leaving only the first panel visible.
        If Dati.Nome = "" Then
            SplitContainer1.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Starts as a new clsRicetta, so the handlers reading Dati.Nome or Dati.Totale have an object
    ''' even if the caller never assigns one.
    ''' </summary>
    Private _Dati As New clsRicetta
    Property Dati As clsRicetta
        Get
            Return _Dati
        End Get
        Set(value As clsRicetta)
            _Dati = value
        End Set
    End Property
    ''' <summary>
    ''' HTML text of the report, shown in the browser at load and written unchanged by the HTML save
    ''' handler.
    ''' </summary>
    Private _Documento As String
    Property Documento As String
        Get
            Return _Documento
        End Get
        Set(value As String)
            _Documento = value
        End Set
    End Property

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' Previews the HTML loaded in wbAnteprima, not the table image.
        wbAnteprima.ShowPrintPreviewDialog()
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Try
            sfdSalva.DefaultExt = "Pagina Web *.htm|*.htm"
            sfdSalva.Title = "Salva Pagina Tabella"
            sfdSalva.Filter = "Pagina Web *.htm|*.htm"
            sfdSalva.FileName = Dati.Nome
            If sfdSalva.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' WriteAllText replaces any existing file; I/O failures are caught below and their
                ' message shown.
                IO.File.WriteAllText(sfdSalva.FileName, Documento)
                MsgBox("Salvataggio eseguito!", MsgBoxStyle.Information, "Salvataggio")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attenzione!")
        End Try

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' With rdb2 checked the template is tabella.jpg, otherwise tabella2.jpg; IIf returns
        ' Object, hence the ToString. Reading the bytes into a MemoryStream means the file is not
        ' held open while the bitmap lives, and drawing only alters this in-memory copy.
        Dim nutrizione = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(Application.StartupPath + IIf(rdb2.Checked, "\dati\tabella.jpg", "\dati\tabella2.jpg").ToString)))
        Dim gr = Graphics.FromImage(nutrizione)
        Dim drawFontLettera = New Font("Arial", 10, FontStyle.Bold)
        Dim drawFontValori = New Font("Arial", 10, FontStyle.Regular)
        Dim drawPen As New Pen(Color.Black, 2)
        ' Each value is right-aligned by subtracting its measured width from the column's right
        ' edge: a string 40 pixels wide against 610 starts at x 570. The y values match the
        ' template's rows, so a template with different row positions needs them changed.
        gr.DrawString(Dati.Totale.Energia_KJ.ToString("###,###"), drawFontValori, Brushes.Black, 610 - gr.MeasureString(Dati.Totale.Energia_KJ.ToString("###,###"), drawFontValori).Width, 105)
        gr.DrawString(Dati.Totale.Energia_Kcal.ToString("###,###"), drawFontValori, Brushes.Black, 570 - gr.MeasureString(Dati.Totale.Energia_Kcal.ToString("###,###"), drawFontValori).Width, 185)
        ' "##0.##" keeps at most two decimals and at least one integer digit, so 3.5 prints as 3.5
        ' and 0 as 0.
        gr.DrawString(Dati.Totale.Lipidi_tot.ToString("##0.##"), drawFontValori, Brushes.Black, 630 - gr.MeasureString(Dati.Totale.Lipidi_tot.ToString("##0.##"), drawFontValori).Width, 260)
        gr.DrawString(Dati.Totale.Saturi_tot.ToString("##0.##"), drawFontValori, Brushes.Black, 630 - gr.MeasureString(Dati.Totale.Saturi_tot.ToString("##0.##"), drawFontValori).Width, 337)
        gr.DrawString(Dati.Totale.Glucidi_tot.ToString("##0.##"), drawFontValori, Brushes.Black, 630 - gr.MeasureString(Dati.Totale.Glucidi_tot.ToString("##0.##"), drawFontValori).Width, 417)
        gr.DrawString(Dati.Totale.Glucidi_solub.ToString("##0.##"), drawFontValori, Brushes.Black, 630 - gr.MeasureString(Dati.Totale.Glucidi_solub.ToString("##0.##"), drawFontValori).Width, 490)
        gr.DrawString(Dati.Totale.Fibre_alim.ToString("##0.##"), drawFontValori, Brushes.Black, 630 - gr.MeasureString(Dati.Totale.Fibre_alim.ToString("##0.##"), drawFontValori).Width, 570)
        gr.DrawString(Dati.Totale.Prot_tot_g.ToString("##0.##"), drawFontValori, Brushes.Black, 630 - gr.MeasureString(Dati.Totale.Prot_tot_g.ToString("##0.##"), drawFontValori).Width, 645)
        gr.DrawString(Dati.Totale.Sale.ToString("##0.##"), drawFontValori, Brushes.Black, 630 - gr.MeasureString(Dati.Totale.Sale.ToString("##0.##"), drawFontValori).Width, 720)       'Sale
        ' The percentage column is drawn only when rdb3 is checked; each entry is the total
        ' divided by the matching ValoriMedi field times 100, so 500 kcal against 2000 gives 25 %.
        If rdb3.Checked Then
            gr.DrawString((Dati.Totale.Energia_KJ / Dati.ValoriMedi.Energia_KJ * 100).ToString("##0.##") & " %", drawFontValori, Brushes.Black, 910 - gr.MeasureString((Dati.Totale.Energia_KJ / Dati.ValoriMedi.Energia_KJ * 100).ToString("##0.##") & " %", drawFontValori).Width, 105)
            gr.DrawString((Dati.Totale.Energia_Kcal / Dati.ValoriMedi.Energia_Kcal * 100).ToString("##0.##") & " %", drawFontValori, Brushes.Black, 910 - gr.MeasureString((Dati.Totale.Energia_Kcal / Dati.ValoriMedi.Energia_Kcal * 100).ToString("##0.##") & " %", drawFontValori).Width, 185)
            gr.DrawString((Dati.Totale.Lipidi_tot / Dati.ValoriMedi.Lipidi_tot * 100).ToString("##0.##") & " %", drawFontValori, Brushes.Black, 910 - gr.MeasureString((Dati.Totale.Lipidi_tot / Dati.ValoriMedi.Lipidi_tot * 100).ToString("##0.##") & " %", drawFontValori).Width, 260)
            gr.DrawString((Dati.Totale.Saturi_tot / Dati.ValoriMedi.Saturi_tot * 100).ToString("##0.##") & " %", drawFontValori, Brushes.Black, 910 - gr.MeasureString((Dati.Totale.Saturi_tot / Dati.ValoriMedi.Saturi_tot * 100).ToString("##0.##") & " %", drawFontValori).Width, 337)
            gr.DrawString((Dati.Totale.Glucidi_tot / Dati.ValoriMedi.Glucidi_tot * 100).ToString("##0.##") & " %", drawFontValori, Brushes.Black, 910 - gr.MeasureString((Dati.Totale.Glucidi_tot / Dati.ValoriMedi.Glucidi_tot * 100).ToString("##0.##") & " %", drawFontValori).Width, 417)
            gr.DrawString((Dati.Totale.Glucidi_solub / Dati.ValoriMedi.Glucidi_solub * 100).ToString("##0.##") & " %", drawFontValori, Brushes.Black, 910 - gr.MeasureString((Dati.Totale.Glucidi_solub / Dati.ValoriMedi.Glucidi_solub * 100).ToString("##0.##") & " %", drawFontValori).Width, 490)
            ' Fibre gets a dash in the percentage column instead of a ratio.
            gr.DrawString("--", drawFontValori, Brushes.Black, 910 - gr.MeasureString("--", drawFontValori).Width, 570)
            gr.DrawString((Dati.Totale.Prot_tot_g / Dati.ValoriMedi.Prot_tot_g * 100).ToString("##0.##") & " %", drawFontValori, Brushes.Black, 910 - gr.MeasureString((Dati.Totale.Prot_tot_g / Dati.ValoriMedi.Prot_tot_g * 100).ToString("##0.##") & " %", drawFontValori).Width, 645)
            gr.DrawString((Dati.Totale.Sale / Dati.ValoriMedi.Sale * 100).ToString("##0.##") & " %", drawFontValori, Brushes.Black, 910 - gr.MeasureString((Dati.Totale.Sale / Dati.ValoriMedi.Sale * 100).ToString("##0.##") & " %", drawFontValori).Width, 720)
        End If
        ' The bitmap is not disposed here because it becomes the PictureBox image.
        gr.Dispose() : drawFontLettera.Dispose() : drawFontValori.Dispose() : drawPen.Dispose()
        ' Releases the previous table image before replacing it, so repeated clicks do not pile up
        ' bitmaps.
        If pctTabella.Image IsNot Nothing Then pctTabella.Image.Dispose()
        pctTabella.Image = nutrizione
    End Sub

    Private Sub btnSalvaTb_Click(sender As Object, e As EventArgs) Handles btnSalvaTb.Click
        Try
            sfdSalva.DefaultExt = "immagine *.jpg|*.jpg"
            sfdSalva.Title = "Salva immagine Tabella"
            sfdSalva.Filter = "immagine *.jpg|*.jpg"
            sfdSalva.FileName = Dati.Nome
            If sfdSalva.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Needs Button1 to have produced an image first; if pctTabella has none, the call
                ' throws and the Catch shows the message.
                pctTabella.Image.Save(sfdSalva.FileName)
                MsgBox("Salvataggio eseguito!", MsgBoxStyle.Information, "Salvataggio")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attenzione!")
        End Try

    End Sub
End Class
