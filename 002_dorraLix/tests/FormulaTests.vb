' Drives the dorraLix control in a real, shown form and checks formula results, cell bodies,
' floating pictures and column filters. The constructor sets the invariant culture so results read
' back with a decimal point, logs the CheckBoxClick and CellMouseUp events as text in aEvents, and
' writes an 8 by 8 all-red PNG for the picture tests; Dispose undoes all three. Clicks replay the
' inner grid's protected mouse handlers, and colours are read from a bitmap of that grid; both are
' placed by the control's own cell geometry. Calls on the control take 1-based rows and columns,
' while Ws calls take 0-based ones.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports unvell.ReoGrid

''' <summary>Formulas, cell bodies, floating pictures and column filters of the control in a shown form.</summary>
Public Class FormulaTests
    Implements IDisposable

    Private ReadOnly oForm As New Form With {.Width = 1200, .Height = 700}
    Private ReadOnly oGrid As New Global.dorraLix.dorraLix With {.Dock = DockStyle.Fill}
    Private ReadOnly aEvents As New List(Of String)
    Private ReadOnly cRed As String = Path.Combine(Path.GetTempPath(), "dorraLix-red.png")
    Private ReadOnly oCulture As CultureInfo = CultureInfo.CurrentCulture

    Public Sub New()
        CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
        oForm.Controls.Add(oGrid)
        oForm.Show()
        Application.DoEvents()
        ' The handlers log 0-based positions, so a click on cell (2, 2) shows as "1 1".
        AddHandler oGrid.EventObj.CellMouseUp, Sub(r, c, b) aEvents.Add($"CellMouseUp {r} {c} {b}")
        AddHandler oGrid.EventObj.CheckBoxClick, Sub(r, c, cmd) aEvents.Add($"CheckBoxClick {r} {c} {cmd}")
        Using b As New Bitmap(8, 8)
            System.Drawing.Graphics.FromImage(b).Clear(Color.Red)
            b.Save(cRed, Imaging.ImageFormat.Png)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oForm.Dispose()
        File.Delete(cRed)
        CultureInfo.CurrentCulture = oCulture
    End Sub

    Private ReadOnly Property Ws As Worksheet
        Get
            Return oGrid.GetWorkSheet(oGrid.Sheet)
        End Get
    End Property

    Private Sub Input(ByVal cHandler As String, ByVal oArgs As EventArgs)
        ' Reflection reaches Control's protected OnMouseDown or OnMouseUp on the inner grid, so
        ' the grid reacts as it would to a real mouse event; DoEvents then lets queued work finish
        ' before the test checks state.
        GetType(Control).GetMethod(cHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oGrid.RGrid, {oArgs})
        Application.DoEvents()
    End Sub

    ' Clicks the middle of a cell (1-based); the column headers are 20 pixels high.
    Private Sub ClickCell(ByVal nRow As Integer, ByVal nCol As Integer)
        ' x counts from the inner grid's left edge, past the row headers: with a 40-pixel header,
        ' a cell that starts at 80 and is 70 wide is hit at 155. y falls 10 pixels into the row.
        Dim oArgs As New MouseEventArgs(MouseButtons.Left, 1, oGrid.RowHeaderWidth + oGrid.CellLeftPosition(nRow, nCol) + oGrid.CellWidth(nRow, nCol) / 2, 20 + oGrid.RowTop(nRow) + 10, 0)
        Input("OnMouseDown", oArgs)
        Input("OnMouseUp", oArgs)
    End Sub

    ' The colour the grid paints at the middle of a cell, or at sheet pixel (x, y).
    Private Function PixelAt(ByVal x As Single, ByVal y As Single) As Integer
        Using b As New Bitmap(oGrid.RGrid.Width, oGrid.RGrid.Height)
            oGrid.RGrid.DrawToBitmap(b, New Rectangle(Point.Empty, b.Size))
            Return b.GetPixel(CInt(oGrid.RowHeaderWidth + x), CInt(20 + y)).ToArgb()
        End Using
    End Function
    Private Function CellPixel(ByVal nRow As Integer, ByVal nCol As Integer) As Integer
        Return PixelAt(oGrid.CellLeftPosition(nRow, nCol) + oGrid.CellWidth(nRow, nCol) / 2, oGrid.RowTop(nRow) + 10)
    End Function

    Private Sub Fill(ByVal nCol As Integer, ParamArray aText() As String)
        For i = 0 To aText.Length - 1
            oGrid.SetCellText(i + 1, nCol, aText(i))
        Next
    End Sub

    <Fact>
    Public Sub Job4_FormulasUseTheControlsFunctionsAndFollowChanges()
        Fill(1, "2", "1", "10", "100")
        Fill(2, "3", "x", "x", "y")
        oGrid.Rowhidden(3) = True
        oGrid.Formula(1, 3) = "=A1+B1"
        oGrid.Formula(1, 4) = "SUBTOTAL(109, A2:A4)"
        oGrid.Formula(2, 4) = "SUBTOTAL(102, A2:A5)"
        oGrid.Formula(3, 4) = "SUMIF(0, B2:B4, ""x"", A2:A4)"
        oGrid.Formula(4, 4) = "iif(A1>1, C1*2, 0)"
        oGrid.Formula(5, 4) = "round(A4/3, 1)"
        Assert.Equal("A1+B1", oGrid.Formula(1, 3))
        ' C1 = 2 + 3. D1 sums the visible A2 and A4, 1 + 100 = 101. D3 adds A where B is "x" in
        ' visible rows, which is only A2 = 1. D4 doubles C1 because A1 > 1. D5 is 100 / 3 rounded
        ' to one place.
        Assert.Equal({"5", "101", "3", "1", "10", "33.3"}, {oGrid.TextRC(1, 3), oGrid.TextRC(1, 4), oGrid.TextRC(2, 4), oGrid.TextRC(3, 4), oGrid.TextRC(4, 4), oGrid.TextRC(5, 4)})

        ' A changed cell and a shown row recompute the formulas that depend on them.
        oGrid.SetCellText(1, 1, "7")
        oGrid.Rowhidden(3) = False
        ' With A1 = 7 and row 3 shown: C1 = 7 + 3, D1 = 1 + 10 + 100 and D3 = 1 + 10. D4 = 20 only
        ' because C1 was recomputed first. D2 rises by the one row that is no longer hidden.
        Assert.Equal({"10", "111", "4", "11", "20"}, {oGrid.TextRC(1, 3), oGrid.TextRC(1, 4), oGrid.TextRC(2, 4), oGrid.TextRC(3, 4), oGrid.TextRC(4, 4)})
        Assert.Equal(10.0, Ws.GetCellData(0, 2))
    End Sub

    <Fact>
    Public Sub Formula_OperatorsTextAndErrors()
        Fill(1, "2", "abc")
        ' Every case overwrites E1, so each result is fresh. The cases cover * before +, & binding
        ' loosest, unary minus, an empty A9 joining as empty text, a comparison printing TRUE, "="
        ' matching "abc" with "ABC", and the error each broken formula gives.
        Dim aCases = {
            ({"1+2*3&""!""", "7!"}), ({"(1+2)*-A1", "-6"}), ({"10/4-1", "1.5"}), ({"A2&""-""&A9&(A1>=2)", "abc-TRUE"}),
            ({"iif(A2=""ABC"", 1, 2)+iif(A1<>2, 1, 2)", "3"}), ({"iif(""10"">A1, 1, 2)", "1"}),
            ({"nosuch(1)", "#NAME?"}), ({"1/0", "#DIV/0!"}), ({"A2+1", "#VALUE!"}), ({"1+", "#NAME?"}), ({"A1:A2", "#VALUE!"})}
        For Each a In aCases
            oGrid.Formula(1, 5) = a(0)
            Assert.Equal(a(1), oGrid.TextRC(1, 5))
        Next
        ' A formula may reach itself only through an error.
        oGrid.Formula(2, 5) = "E2+1"
        Assert.Equal("#REF!", oGrid.TextRC(2, 5))
    End Sub

    <Fact>
    Public Sub Formula_TypedTextStartsOneAndPlainDataReplacesIt()
        oGrid.SetCellText(1, 1, "4")
        oGrid.SetCellText(1, 2, "=A1*10")
        Assert.Equal("A1*10", oGrid.Formula(1, 2))
        Assert.Equal("40", oGrid.TextRC(1, 2))
        oGrid.SetCellText(1, 2, "5")
        oGrid.SetCellText(1, 1, "6")
        Assert.Null(oGrid.Formula(1, 2))
        Assert.Equal("5", oGrid.TextRC(1, 2))
        ' With the reference update off only the formula being set is computed.
        oGrid.Formula(2, 2) = "A1+1"
        oGrid.Formula_AutoUpdateReferenceCell = False
        oGrid.SetCellText(1, 1, "1")
        ' B2 was computed as 6 + 1 when it was set; with the update off, changing A1 leaves it at
        ' 7.
        Assert.Equal("7", oGrid.TextRC(2, 2))
    End Sub

    <Fact>
    Public Sub Job9_CheckBoxImageButtonAndImageCellsInTheirCells()
        oGrid.SetCellCheckBox(2, 2, "cmd")
        ClickCell(2, 2)
        Assert.True(oGrid.IsChecked(2, 2))
        oGrid.IsChecked(2, 2) = False
        oGrid.IsChecked(2, 2) = False
        ' The click and the two equal assignments must leave exactly two CheckBoxClick records,
        ' each carrying the command text given to SetCellCheckBox.
        Assert.Equal({"CheckBoxClick 1 1 cmd", "CheckBoxClick 1 1 cmd"}, aEvents.Where(Function(e) e.StartsWith("CheckBox")))

        oGrid.SetCellImageButton(3, 2, cRed, "btn")
        aEvents.Clear()
        ClickCell(3, 2)
        Assert.Equal({"CellMouseUp 2 1 1", "CellMouseUp 2 1 1"}, aEvents)
        Assert.Equal(Color.Red.ToArgb(), CellPixel(3, 2))
        oGrid.SetImageButton(3, 2)
        Assert.NotEqual(Color.Red.ToArgb(), CellPixel(3, 2))

        oGrid.SetCellTypeImage(4, 2, cRed, 0)
        Assert.Equal(Color.Red.ToArgb(), CellPixel(4, 2))
        oGrid.SetImageCell(4, 2)
        Assert.Equal(Color.White.ToArgb(), CellPixel(4, 2))
        Assert.Same(Ws.CreateAndGetCell(3, 1), Ws.CreateAndGetCell(3, 1).Body.Cell)
    End Sub

    <Fact>
    Public Sub Job9_SetImageSizesAFloatingPictureOverRowsAndColumnsAndCentresIt()
        ' The arguments read picture, row, column, rows, columns: 3 rows by 2 columns from (2, 2).
        ' The width is therefore two column widths, and the height runs from the top of row 2 to
        ' the top of row 5.
        oGrid.SetImage(cRed, 2, 2, 3, 2)
        ' With no span, the 8-pixel picture is centred in its cell: in a 70-pixel cell it starts
        ' 31 pixels in.
        oGrid.SetImage(cRed, 6, 2, 0, 0, 3)
        Dim o = Ws.FloatingObjects(0)
        Assert.Equal(New Single() {oGrid.CellLeftPosition(2, 2), oGrid.RowTop(2), oGrid.CellWidth(2, 2) + oGrid.CellWidth(2, 3), oGrid.RowTop(5) - oGrid.RowTop(2)}, {o.Location.X, o.Location.Y, o.Width, o.Height})
        Dim oCentred = Ws.FloatingObjects(1)
        Assert.Equal(oGrid.CellLeftPosition(6, 2) + (oGrid.CellWidth(6, 2) - 8) / 2, oCentred.Location.X)
        Assert.Equal(Color.Red.ToArgb(), PixelAt(o.Location.X + o.Width / 2, o.Location.Y + o.Height - 5))
        Assert.Equal(Color.Red.ToArgb(), PixelAt(oCentred.Location.X + 4, oCentred.Location.Y + 4))
    End Sub

    <Fact>
    Public Sub Job10_FilterHidesRowsWhoseValuesAreUntickedUntilCleared()
        Fill(1, "h", "a", "b", "a", "c", "b")
        Fill(2, "", "1", "2", "3", "4", "5")
        oGrid.Formula(1, 3) = "SUBTOTAL(109, B2:B6)"
        oGrid.CreateFilter(2, 1, 6, 1)
        Dim oMenu = Ws.filters(0).ColumnMenu(0)
        Assert.Equal({"a", "b", "c"}, oMenu.Items.Cast(Of ToolStripMenuItem).Select(Function(i) i.Text))
        oMenu.Items.Cast(Of ToolStripMenuItem).First(Function(i) i.Text = "b").PerformClick()
        Assert.False(oGrid.Rowhidden(3))
        oGrid.ApplyFilter()
        ' Rows 3 and 6 hold "b", so C1 then sums only the visible B2, B4 and B5: 1 + 3 + 4 = 8.
        Assert.Equal({False, False, True, False, False, True}, Enumerable.Range(1, 6).Select(Function(r) oGrid.Rowhidden(r)))
        Assert.Equal("8", oGrid.TextRC(1, 3))

        ' The header menu makes a filter from LastRowHeader over the selected columns; Clear filter shows the rows.
        oGrid.SetSelection(1, 1, 10, 2)
        oGrid.LastRowHeader = 1
        Dim oItems = oGrid.RGrid.ColumnHeaderContextMenuStrip.Items
        oItems("FilterToolStripMenuItem").PerformClick()
        ' The menu's filter starts on the row after LastRowHeader and spans the two selected
        ' columns. It covers rows 2 to 6, although the selection reaches row 10.
        Assert.Equal(New RangePosition(1, 0, 5, 2), Ws.filters(1).ApplyRange)
        Ws.filters(1).ColumnMenu(1).Items.Cast(Of ToolStripMenuItem).First(Function(i) i.Text = "1").PerformClick()
        Ws.filters(1).Apply()
        Assert.True(oGrid.Rowhidden(2))
        oItems("ClearFilterToolStripMenuItem").PerformClick()
        Assert.False(oGrid.Rowhidden(2))
        ' Clear filter also shows row 3, which the first filter hid, and leaves one filter in the
        ' list.
        Assert.False(oGrid.Rowhidden(3))
        Assert.Single(Ws.filters)
    End Sub
End Class
