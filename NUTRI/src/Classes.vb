Imports System.Drawing.Printing

''' <summary>
''' Order defaults to SortOrder.None, which is not Descending, so an instance built without an order
''' sorts ascending.
''' </summary>
Public Class ListViewItemComparer : Implements IComparer
    Private col As Integer
    Private order As SortOrder
    Private _Tipo As Char
    Public Sub New()
        col = 0
    End Sub 'New
    Public Sub New(ByVal theOrder As SortOrder)
        order = theOrder
    End Sub 'New
    Public Sub New(ByVal column As Integer)
        col = column
    End Sub
    Public Sub New(ByVal theOrder As SortOrder, ByVal column As Integer)
        order = theOrder
        col = column
    End Sub
    Public Sub New(ByVal theOrder As SortOrder, ByVal column As Integer, ByVal Tipo As Char)
        order = theOrder
        col = column
        _Tipo = Tipo
    End Sub

    Function CompareOld(ByVal x As Object, ByVal y As Object) As Integer
        If CType(x, ListViewItem).SubItems.Count <= col Then col = 0
        Dim returnvalue As Integer

        Try

            returnvalue = [String].Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
        Catch
            returnvalue = 0
        Finally
            If order = SortOrder.Descending Then returnvalue = 0 - returnvalue
        End Try
        Return returnvalue
    End Function 'CompareOld
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' An item with too few subitems makes this comparison use column 0.
        Dim c As Integer = If(CType(x, ListViewItem).SubItems.Count <= col, 0, col)
        Dim returnvalue As Integer

        Try
            ' "T" compares as text, "N" as Decimal and "D" as DateTime. Any other code, including
            ' an unset Tipo, falls back to text.
            If _Tipo = "T" Then
                returnvalue = [String].Compare(CType(x, ListViewItem).SubItems(c).Text, CType(y, ListViewItem).SubItems(c).Text)
            ElseIf _Tipo = "N" Then
                returnvalue = Decimal.Compare(CDec(CType(x, ListViewItem).SubItems(c).Text), CDec(CType(y, ListViewItem).SubItems(c).Text))
            ElseIf _Tipo = "D" Then
                returnvalue = DateTime.Compare(CDate(CType(x, ListViewItem).SubItems(c).Text), CDate(CType(y, ListViewItem).SubItems(c).Text))
            Else
                returnvalue = [String].Compare(CType(x, ListViewItem).SubItems(c).Text, CType(y, ListViewItem).SubItems(c).Text)

            End If
        Catch
            ' Text that CDec or CDate cannot convert makes the two items compare as equal, so
            ' those rows keep no defined order.
            returnvalue = 0
        Finally
            ' This runs in Finally, so it also flips results from the Catch branch; zero stays
            ' zero.
            If order = SortOrder.Descending Then returnvalue = 0 - returnvalue
        End Try
            Return returnvalue
    End Function 'Compare
End Class

Public Class ListViewColumnSorter

    Implements IComparer

    ' Specifies the column to be sorted

    Private ColumnToSort As Integer

    ' Specifies the order in which to sort (i.e. 'Ascending').

    Private OrderOfSort As SortOrder

    ' Case insensitive comparer object

    Private ObjectCompare As CaseInsensitiveComparer

    ' Class constructor.  Initializes various elements

    Public Sub New()

        ' Initialize the column to '0'.

        ColumnToSort = 0

        ' Initialize the sort order to 'none'.

        OrderOfSort = SortOrder.None

        ' Initialize the CaseInsensitiveComparer object.

        ObjectCompare = New CaseInsensitiveComparer()

    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        Dim compareResult As Integer

        Dim listviewX As ListViewItem

        Dim listviewY As ListViewItem

        ' Cast the objects to be compared to ListViewItem objects

        listviewX = CType(x, ListViewItem)

        listviewY = CType(y, ListViewItem)

        ' When an exception is swallowed here, compareResult keeps its default of 0, so the items
        ' count as equal.
        Try

            ' Numbers are compared only when both cells are numeric, dates only when both are
            ' dates; otherwise the cells compare as text.
            If IsNumeric(listviewX.SubItems(ColumnToSort).Text) Then

                ' Compare the two items
                If IsNumeric(listviewY.SubItems(ColumnToSort).Text) Then
                    compareResult = ObjectCompare.Compare(CDbl(listviewX.SubItems(ColumnToSort).Text), CDbl(listviewY.SubItems(ColumnToSort).Text))
                Else
                    compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)
                End If

            ElseIf IsDate(listviewX.SubItems(ColumnToSort).Text) AndAlso IsDate(listviewY.SubItems(ColumnToSort).Text) Then
                ' Compare the two items as dates
                compareResult = ObjectCompare.Compare(CDate(listviewX.SubItems(ColumnToSort).Text), CDate(listviewY.SubItems(ColumnToSort).Text))

            Else
                ' Compare the two items
                compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)
            End If
        Catch ex As Exception
        End Try

        ' Calculate correct return value based on object comparison
        If OrderOfSort = SortOrder.Ascending Then

            ' Ascending sort is selected, return normal result of compare operation
            Return compareResult

        ElseIf OrderOfSort = SortOrder.Descending Then

            ' Descending sort is selected, return negative result of compare operation

            Return (-compareResult)

        Else

            ' Return '0' to indicate that they are equal

            Return 0

        End If

    End Function


    ''' <summary>
    ''' The index is not checked here. An index beyond an item's subitems makes Compare throw
    ''' internally and return 0 for that pair.
    ''' </summary>
    Public Property SortColumn() As Integer

        Set(ByVal Value As Integer)

            ColumnToSort = Value

        End Set

        Get

            Return ColumnToSort

        End Get

    End Property

    Public Property Order() As SortOrder

        Set(ByVal Value As SortOrder)

            OrderOfSort = Value

        End Set

        Get

            Return OrderOfSort

        End Get

    End Property


End Class
''' <summary>
''' _CurrentRow, _NPage and _LastGroup carry state from one page to the next within a print run.
''' </summary>
Public Class ListViewPrint : Inherits PrintDocument
    Private _CurrentRow As Integer
    Private _NPage As Integer
    Private printFont As Font

    Private lvwPrint As ListView
    Private _LastGroup As String = ""
    Private _Intestazione As String = ""
    Public Sub New(ByVal lvwPrint As ListView)
        Me.lvwPrint = lvwPrint
    End Sub
    Public Property Intestazione() As String
        Get
            Return _Intestazione
        End Get
        Set(ByVal Value As String)
            Me._Intestazione = Value
        End Set
    End Property
    Public Property Title() As String = ""


    Public Property SubTitle() As String = ""
    Public Property TitlePiePage() As String = ""
    Public ReadOnly Property CurrentRow() As Integer
        Get
            Return _CurrentRow            'return the current row because some items take up more than one row so we can't use i + 1.
        End Get
    End Property
    ''' <summary>
    ''' These values are reset at the start of every print run, so printing the same instance again
    ''' starts at row 0, page 1, with no group printed.
    ''' </summary>
    Protected Overrides Sub OnBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
        'This event fires as soon as the Print button is pressed, so we can use it to set our stating values.
        Try
            MyBase.OnBeginPrint(e)
            printFont = lvwPrint.Font
            _CurrentRow = 0
            _NPage = 1
            _LastGroup = ""
            ' Columns wider than the printable width turn the whole run to landscape, before its
            ' first page is laid out.
            Dim X0 As Integer, wMax As Double = 0
            For X0 = 0 To lvwPrint.Columns.Count - 1
                wMax += lvwPrint.Columns(X0).Width
            Next
            If wMax > DefaultPageSettings.Bounds.Width - DefaultPageSettings.Margins.Left - DefaultPageSettings.Margins.Right Then DefaultPageSettings.Landscape = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try

    End Sub
    Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Try
            MyBase.OnPrintPage(e)

            Dim intRows As Integer = 0
            Dim intLineX As Single = 0
            Dim sngY As Single = 0
            Dim intIndex As Integer = 0
            Dim sngStringLength As Single = 0
            Dim blnCompleted As Boolean = False
            Dim _NextCurrentRow As Integer = 0
            Dim CountPrintedRow As Integer = 0
            Dim X1, Y1, X2, Y1_Tmp, W0 As Single
            ' Right minus Width equals Left, so X2 comes out the same as X1. For example, a left
            ' margin of 100 gives X1 = X2 = 50, and drawing starts halfway into the margin.
            X1 = e.MarginBounds.Left / 2 : Y1 = e.MarginBounds.Top / 2 : X2 = (e.MarginBounds.Right - e.MarginBounds.Width) / 2
            W0 = e.MarginBounds.Width
            sngY = Y1
            If Intestazione <> "" Then
                printFont = New Font("Arial", 7)
                e.Graphics.DrawString(Intestazione, printFont, Brushes.Black, X1, sngY, New StringFormat())
                sngY += printFont.GetHeight(e.Graphics)
            End If
            printFont = New Font("Arial", 14, FontStyle.Bold)
            ' The title is centred on the full page width, not on the margin bounds.
            e.Graphics.DrawString(Me.Title, printFont, Brushes.Black, (e.PageBounds.Width - e.Graphics.MeasureString(Title, printFont).Width) / 2, sngY, New StringFormat())
            sngY += printFont.GetHeight(e.Graphics)
            printFont = New Font("Arial", 10)
            'Print subtitle and print date
            e.Graphics.DrawString(Me.SubTitle, printFont, Brushes.Black, X1, sngY, New StringFormat())
            ' The date always uses dd/MM/yyyy, whatever the culture, and is right-aligned to the
            ' page width minus X2.
            e.Graphics.DrawString("Stampato il " & Format(Now, "dd/MM/yyyy"), printFont, Brushes.Black, e.PageBounds.Width - X2 - e.Graphics.MeasureString("Stampato il " & Format(Now, "dd/MM/yyyy"), printFont).Width, sngY, New StringFormat())
            intLineX = X1
            sngY += printFont.GetHeight(e.Graphics)
            e.Graphics.DrawLine(Pens.Black, X1, sngY, e.PageBounds.Width - X2, sngY)
            sngY += printFont.GetHeight(e.Graphics)

            printFont = New Font("Arial", 8)
            ' Rows stop above this limit, which is four 8-point Arial lines above the bottom
            ' margin and leaves room for the footer.
            Y1_Tmp = e.MarginBounds.Bottom - printFont.GetHeight(e.Graphics) * 4
            'Print column titles
            printFont = lvwPrint.Font
            intIndex = 0
            For intIndex = 0 To lvwPrint.Columns.Count - 1
                'this loop prints the column titles
                If lvwPrint.Columns(intIndex).Width > 0 Then
                    e.Graphics.FillRectangle(Brushes.LightGray, intLineX, sngY, lvwPrint.Columns(intIndex).Width, printFont.GetHeight(e.Graphics))
                    e.Graphics.DrawRectangle(Pens.Black, intLineX, sngY, lvwPrint.Columns(intIndex).Width, printFont.GetHeight(e.Graphics))
                    e.Graphics.DrawString(lvwPrint.Columns(intIndex).Text, printFont, Brushes.Black, intLineX, sngY, New StringFormat())
                    intLineX += (lvwPrint.Columns(intIndex).Width)
                End If
            Next
            sngY += printFont.GetHeight(e.Graphics)

            intLineX = X1
            intRows = CInt((e.MarginBounds.Height - (sngY - Y1)) / printFont.GetHeight(e.Graphics))

            _NextCurrentRow = _CurrentRow

            ' An empty list prints the headings and the footer only.
            Do While blnCompleted = False AndAlso _NextCurrentRow < lvwPrint.Items.Count

                If lvwPrint.ShowGroups AndAlso lvwPrint.Items(_NextCurrentRow).Group IsNot Nothing Then
                    ' Groups are told apart by Name, not by Header. An item with no group is printed
                    ' with no heading of its own.
                    If lvwPrint.Items(_NextCurrentRow).Group.Name <> _LastGroup Then
                        ' A group heading takes three lines. If they do not fit, the page ends
                        ' before this row, and _LastGroup is left unchanged so the heading is
                        ' printed again at the top of the next page.
                        If sngY + (printFont.GetHeight(e.Graphics) * 3) < Y1_Tmp Then
                            'Print Group Separator
                            _LastGroup = lvwPrint.Items(_NextCurrentRow).Group.Name

                            sngY += printFont.GetHeight(e.Graphics)
                            printFont = New Font("Arial", 8, FontStyle.Bold)
                            e.Graphics.DrawString(lvwPrint.Items(_NextCurrentRow).Group.Header, printFont, Brushes.Black, intLineX, sngY, New StringFormat())
                            sngY += printFont.GetHeight(e.Graphics)
                            e.Graphics.DrawLine(Pens.Blue, intLineX, sngY, intLineX + 300, sngY)
                            sngY += printFont.GetHeight(e.Graphics)
                            CountPrintedRow += 3
                            printFont = lvwPrint.Font
                        Else
                            blnCompleted = True
                            Exit Do
                        End If
                    End If
                End If

                For intIndex = 0 To lvwPrint.Columns.Count - 1
                    'this loop prints the next row of items
                    If lvwPrint.Columns(intIndex).Width > 0 Then
                        e.Graphics.DrawRectangle(Pens.Black, intLineX, sngY, lvwPrint.Columns(intIndex).Width, printFont.GetHeight(e.Graphics))
                        If lvwPrint.Columns(intIndex).TextAlign = HorizontalAlignment.Right Then
                            ' The cell is right-aligned by moving it over by the column width
                            ' minus the measured text width. For example, width 80 and text width
                            ' 30 start the text 50 units in.
                            e.Graphics.DrawString(lvwPrint.Items(_NextCurrentRow).SubItems(intIndex).Text.Replace(vbCrLf, ""), printFont, Brushes.Black, intLineX + (lvwPrint.Columns(intIndex).Width - e.Graphics.MeasureString(lvwPrint.Items(_NextCurrentRow).SubItems(intIndex).Text, printFont).Width), sngY, New StringFormat())
                        Else
                            e.Graphics.DrawString(lvwPrint.Items(_NextCurrentRow).SubItems(intIndex).Text.Replace(vbCrLf, ""), printFont, Brushes.Black, intLineX, sngY, New StringFormat())
                        End If
                        intLineX += lvwPrint.Columns(intIndex).Width
                    End If
                Next
                CountPrintedRow += 1
                _NextCurrentRow += 1
                sngY += printFont.GetHeight(e.Graphics)
                intLineX = X1
                ' Another row is attempted only if a full line still fits above Y1_Tmp and items
                ' remain.
                If sngY + printFont.GetHeight(e.Graphics) < Y1_Tmp AndAlso _NextCurrentRow < (lvwPrint.Items.Count) Then
                    'If there's enough room for at least one more row, then keep going. Otherwise, exit the loop
                    blnCompleted = False
                Else
                    blnCompleted = True
                End If
            Loop
            'Piè di pagina e intestazione 2
            printFont = New Font("Arial", 8)
            ' The footer sits one 8-point line above the bottom margin. The rule is drawn at the
            ' same Y, along the top of the footer text.
            sngY = e.MarginBounds.Bottom - printFont.GetHeight(e.Graphics)
            intLineX = X1
            If TitlePiePage.Length > 0 Then
                e.Graphics.DrawString(TitlePiePage, printFont, Brushes.Black, X1, sngY, New StringFormat())
            End If
            e.Graphics.DrawLine(Pens.Black, X1, sngY, e.PageBounds.Width - X2, sngY)
            e.Graphics.DrawString("Pag. " & _NPage.ToString, printFont, Brushes.Black, e.PageBounds.Width - X2 - e.Graphics.MeasureString("Pag. " & _NPage.ToString, printFont).Width, sngY, New StringFormat())
            'Prepare for another page if there's any items left to print
            _CurrentRow = _NextCurrentRow
            _NPage += 1
            ' Setting HasMorePages to True makes the document call OnPrintPage again, and that
            ' page resumes from _CurrentRow.
            If _CurrentRow < lvwPrint.Items.Count Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)

        End Try
    End Sub
End Class
