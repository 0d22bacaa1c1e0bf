' Drives the dorraLix control as a host would, inside a shown form, and checks the underlying
' ReoGrid worksheet, the tool strip items and the raised events. The constructor builds a fresh
' form and control for each test, turns the strips on after the form shows, and logs every host
' event as a line of text in aEvents. Dispose releases a held Ctrl key and disposes the form.
' Input fakes keys and clicks by invoking Control's protected handlers through reflection.
' ClickCell turns a 1-based cell into pixel coordinates, and HoldCtrl writes Mono's keyboard table
' so that ModifierKeys reports Ctrl.
Imports System.Reflection
Imports Microsoft.Win32
Imports unvell.ReoGrid

''' <summary>The control as the host uses it: shown in a form, driven through its public members,
''' its tool strips and menus, and the keyboard and mouse of its grid.</summary>
Public Class ControlTests
    Implements IDisposable

    Private ReadOnly oForm As New Form With {.Width = 1200, .Height = 700}
    Private ReadOnly oGrid As New Global.dorraLix.dorraLix With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Event log in arrival order; tests search it with Contains or filter it by text.
    ''' </summary>
    Private ReadOnly aEvents As New List(Of String)

    Public Sub New()
        oForm.Controls.Add(oGrid)
        oForm.Show()
        ' Set after Show and pumped with DoEvents so the strips, value box and grid are laid out
        ' before a test reads positions.
        oGrid.ShowGridProp = True
        Application.DoEvents()
        Dim e = oGrid.EventObj
        AddHandler e.CellMouseDown, Sub(r, c) aEvents.Add($"CellMouseDown {r} {c}")
        AddHandler e.CellMouseUp, Sub(r, c, b) aEvents.Add($"CellMouseUp {r} {c} {b}")
        AddHandler e.KeyPress, Sub(k, s) aEvents.Add($"KeyPress {k} {s}")
        AddHandler e.KeyDown, Sub(k)
                                  aEvents.Add($"KeyDown {CInt(k)}")
                                  ' NoDefault is reassigned on every key: it is true only for
                                  ' Delete, so Delete is cancelled while other keys keep their
                                  ' default action.
                                  oGrid.NoDefault = CInt(k) = Keys.Delete
                              End Sub
        AddHandler e.SelChange, Sub() aEvents.Add("SelChange")
        AddHandler e.DrawCell, Sub(r1, c1, r2, c2) aEvents.Add($"DrawCell {r1} {c1} {r2} {c2}")
        AddHandler e.ControlSourceChanged, Sub() aEvents.Add("ControlSourceChanged")
        AddHandler e.WorkSheetScrolled, Sub(x, y) aEvents.Add($"WorkSheetScrolled {x} {y}")
        AddHandler e.ColumnsWidthChanged, Sub(c) aEvents.Add($"ColumnsWidthChanged {c}")
        AddHandler e.RowsHeightChanged, Sub(r, n) aEvents.Add($"RowsHeightChanged {r} {n}")
        AddHandler e.AutoFitedColumnWidth, Sub(c) aEvents.Add($"AutoFitedColumnWidth {c}")
        AddHandler e.AfterCellEdit, Sub(r, c, d) aEvents.Add($"AfterCellEdit {r} {c} {d}")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ctrl is released first because the key table belongs to the static keyboard object; a
        ' held key would make the next test's clicks count as Ctrl-clicks.
        HoldCtrl(False)
        oForm.Dispose()
    End Sub

    Private ReadOnly Property Ws As Worksheet
        Get
            ' GetWorkSheet takes the 1-based sheet number; the worksheet it returns indexes cells
            ' from 0, so host cell 2,3 is Ws(1, 2).
            Return oGrid.GetWorkSheet(oGrid.Sheet)
        End Get
    End Property

    Private Function Item(ByVal cName As String) As ToolStripItem
        ' Looks through every tool strip on the control and returns the first item with that name;
        ' First throws when no strip holds it, which fails the test.
        Return oGrid.Controls.OfType(Of ToolStrip)().Select(Function(s) s.Items(cName)).First(Function(i) i IsNot Nothing)
    End Function

    ' Calls a control's own input handler (OnKeyPress, OnMouseUp, ...) as a key or a click would.
    Private Sub Input(ByVal cHandler As String, ByVal oArgs As EventArgs, Optional ByVal oTarget As Control = Nothing)
        ' The method is looked up on Control but invoked on the target, so an override in the grid
        ' runs; without a target the control's RGrid receives the input.
        GetType(Control).GetMethod(cHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(If(oTarget, oGrid.RGrid), {oArgs})
        ' DoEvents lets work posted by the handler, such as a started edit or a repaint, run
        ' before the test checks the result.
        Application.DoEvents()
    End Sub

    ' Enter in the box the grid edits a cell with.
    Private Sub EnterEdit()
        ' The first TextBox child of RGrid is the edit box; Enter there ends the edit that a typed
        ' character began.
        Input("OnKeyDown", New KeyEventArgs(Keys.Enter), oGrid.RGrid.Controls.OfType(Of TextBox)().First())
    End Sub

    ' Clicks a cell (1-based) with the left button; the column headers are 20 pixels high.
    Private Sub ClickCell(ByVal nRow As Integer, ByVal nCol As Integer)
        ' X is the row header width plus the cell's left edge, and Y is the 20-pixel header plus
        ' the row top, each moved 5 pixels into the cell; for example, column 3 with columns 1 and
        ' 2 at 50 and 70 wide lies at RowHeaderWidth + 120 + 5.
        Dim oArgs As New MouseEventArgs(MouseButtons.Left, 1, oGrid.RowHeaderWidth + oGrid.CellLeftPosition(nRow, nCol) + 5, 20 + oGrid.RowTop(nRow) + 5, 0)
        ' Down and up with the same arguments make one click, so both CellMouseDown and
        ' CellMouseUp reach the host.
        Input("OnMouseDown", oArgs)
        Input("OnMouseUp", oArgs)
    End Sub

    ' Mono keeps the keyboard state in its X11 driver; pressing Ctrl there is what Control.ModifierKeys reads.
    Private Shared Sub HoldCtrl(ByVal bDown As Boolean)
        ' The X11 driver type is internal to Mono's Windows Forms assembly, so it is found by its
        ' full name.
        Dim tX11 = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        Dim oKeyboard = tX11.GetField("Keyboard", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        ' With no keyboard object yet, nothing is pressed or released.
        If oKeyboard Is Nothing Then Return
        Dim aState As Byte() = oKeyboard.GetType().GetField("key_state_table", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oKeyboard)
        ' The table is indexed by virtual key code; the high bit 0x80 marks the key as down and 0
        ' marks it as up.
        aState(Keys.ControlKey) = If(bDown, &H80, 0)
    End Sub

    <Fact>
    Public Sub Job2_ShowsGridOf100x50WithBothToolStripsValueBoxAndTabs()
        Assert.Equal(100, oGrid.RowCount)
        Assert.Equal(50, oGrid.ColumnCount)
        Assert.True(oGrid.ShowGridProp)
        Assert.True(oGrid.oCellValueVisible)
        ' Both strips are direct children of the control, and both must be visible once
        ' ShowGridProp is on.
        Dim aStrips = oGrid.Controls.OfType(Of ToolStrip)().ToArray()
        Assert.Equal(2, aStrips.Length)
        Assert.All(aStrips, Sub(s) Assert.True(s.Visible))
        ' The grid starts below both strips and the value box.
        Assert.True(oGrid.RGrid.Top >= aStrips.Sum(Function(s) s.Height) + 20)
        Assert.Equal("Page setup", Item("printSetToolStripButton").Text)
        Assert.Equal(16, Item("boldToolStripButton").Image.Width)
        ' The format box lists four choices; Job14 picks index 1, Number, to show 0.5 with two
        ' decimals.
        Assert.Equal({"General", "Number", "Date", "Text"}, CType(Item("formatCellStripDropDownButton"), ToolStripComboBox).Items.Cast(Of String)())
        Assert.True(oGrid.RGrid.SheetTabVisible)

        oGrid.SetCellText(1, 1, "WWWWWWWW")
        ' Renders the grid to a bitmap and counts dark pixels in its top-left 301 by 61 area,
        ' where the headers and A1 are drawn.
        Using b As New Bitmap(oGrid.RGrid.Width, oGrid.RGrid.Height)
            oGrid.RGrid.DrawToBitmap(b, New Rectangle(Point.Empty, b.Size))
            Dim nDark = 0
            For x = 0 To 300
                For y = 0 To 60
                    ' Brightness below 0.3 counts as ink; more than 50 such pixels shows that
                    ' header lines and text were painted.
                    If b.GetPixel(x, y).GetBrightness() < 0.3 Then nDark += 1
                Next
            Next
            Assert.True(nDark > 50, "the grid paints headers and the text of A1")
        End Using
    End Sub

    <Fact>
    Public Sub Job3_CellDataIsReadAndWrittenOneBased()
        oGrid.SetCellText(2, 3, "abc")
        Assert.Equal("abc", oGrid.GetCellText(2, 3))
        ' Host calls are 1-based: row 2, column 3 is worksheet cell (1, 2) and address $C$2.
        Assert.Equal("abc", Ws(1, 2))
        ' Cells also accepts a column letter, here in lowercase.
        Assert.Equal("abc", oGrid.Cells(2, "c").Data)
        Assert.Equal("$C$2", oGrid.CellAddres(2, 3))
        oGrid.SetCellData(3, 1) = 1234.5
        ' With these arguments the number gets thousands separators and two decimals in the
        ' current culture, which is why the expected text is built with ToString.
        oGrid.SetCellFormat(3, 1, 1, 2, False)
        Assert.Equal(1234.5.ToString("#,##0.00"), oGrid.TextRC(3, 1))
        oGrid.DeleteRangeData(2, 3)
        Assert.Equal("", oGrid.TextRC(2, 3))
        ' SetArrayData takes the grid's own 0-based position.
        oGrid.SetArrayData(0, 0, New Object(,) {{1, 2}, {3, 4}})
        ' Array element (1, 1) = 4 lands at 0-based (1, 1), which is the host's row 2, column 2.
        Assert.Equal("4", oGrid.TextRC(2, 2))

        Dim oPart = oGrid.CopyRange(1, 1, 2, 2)
        ' The 2 by 2 copy goes to rows 10 and 11, so source row 2, column 1 (the 3) ends up in row
        ' 11, column 1; the last argument, 255, is read back below as the font colour of the
        ' pasted cells.
        oGrid.PasteRange(10, 1, 11, 2, oPart, 255)
        Assert.Equal("3", oGrid.TextRC(11, 1))
        oGrid.SetSelection(11, 2, 11, 2)
        Assert.Equal(255, oGrid.FontColor)

        Dim oOther As New Global.dorraLix.dorraLix
        ' Copies from another control's RGrid: source 1,1 to 2,2 goes into 5,5 to 6,6, so the 4
        ' from 2,2 lands in 6,6.
        oOther.CopyPaste(oGrid.RGrid, 1, 1, 2, 2, 5, 5, 6, 6)
        Assert.Equal("4", oOther.TextRC(6, 6))
        oOther.Dispose()
    End Sub

    <Fact>
    Public Sub ClearRange_ActsOnlyWhenAllFourAreMinusOne()
        oGrid.SetCellText(5, 1, "x")
        ' Extra rows and a frozen position are set so the full clear can be seen to reset both.
        oGrid.RowCount = 300
        oGrid.FixRowCol(2, 1)
        ' A real range leaves the cell untouched.
        oGrid.ClearRange(1, 1, 5, 1)
        Assert.Equal("x", oGrid.TextRC(5, 1))
        oGrid.ClearRange(-1, -1, -1, -1)
        Assert.Equal("", oGrid.TextRC(5, 1))
        ' The full clear brings back the default 100 rows and removes the freeze, which then reads
        ' as 0, 0.
        Assert.Equal(100, oGrid.RowCount)
        Dim nRow, nCol As Integer
        oGrid.GetFixPos(nRow, nCol)
        Assert.Equal({0, 0}, {nRow, nCol})
    End Sub

    <Fact>
    Public Sub Job5_StylesReachTheWorksheet()
        Dim oRange As New RangePosition(1, 1, 2, 2)
        ' After name and size come the bold flag and the 1-based range rows 2 to 3, columns 2 to
        ' 3, which is worksheet range (1, 1, 2, 2).
        oGrid.SetFont("Courier New", 14, 1, 2, 2, 3, 3)
        Dim oStyle = Ws.GetRangeStyles(oRange)
        Assert.Equal({"Courier New", "14", "True"}, {oStyle.FontName, oStyle.FontSize.ToString(), oStyle.Bold.ToString()})
        ' Colours are given as &HBBGGRR, so &HFF0000 is blue and 255 is red.
        oGrid.SetPattern(&HFF0000, 2, 2, 3, 3)
        Assert.Equal(Color.Blue.ToArgb(), Ws.GetCellStyles(2, 2).BackColor.ToArgb())
        ' Only the first edge flag is set, and that edge is the left one; colour 255 draws it red.
        oGrid.SetBorder(1, 0, 0, 0, 2, 2, 3, 3, 255)
        Dim oLeft = Ws.GetRangeBorders(oRange).Left
        Assert.Equal(BorderLineStyle.Solid, oLeft.Style)
        Assert.Equal(Color.Red.ToArgb(), CType(oLeft.Color, Color).ToArgb())
        ' With the fourth flag set and these trailing arguments, the bottom edge becomes dashed.
        oGrid.SetBorderEx(0, 0, 0, 1, 2, 2, 3, 3, 0, 0, 3)
        Assert.Equal(BorderLineStyle.Dashed, Ws.GetRangeBorders(oRange).Bottom.Style)

        ' WordWrap is a settable indexed property over the range; SetRangeWordWrap with 0 turns it
        ' back off.
        oGrid.WordWrap(2, 2, 3, 3) = 1
        Assert.Equal(1, oGrid.WordWrap(2, 2, 3, 3))
        oGrid.SetRangeWordWrap(2, 2, 3, 3, 0)
        Assert.Equal(0, oGrid.WordWrap(2, 2, 3, 3))
        ' Horizontal 4 and vertical 3 give right and bottom alignment.
        oGrid.SetAlignMentRange(4, 3, -1, 2, 2, 3, 3)
        Assert.Equal(ReoGridHorAlign.Right, Ws.GetCellStyles(2, 2).HAlign)
        Assert.Equal(ReoGridVerAlign.Bottom, Ws.GetCellStyles(2, 2).VAlign)
        ' The result is row 5 merged across columns 1 to 3, so column 3 reports column 1 as its
        ' merge start.
        oGrid.SetMergeRange(1, 5, 1, 5, 3)
        Assert.True(oGrid.isMergedCell(5, 1))
        Assert.Equal(1, oGrid.MergetStartCol(5, 3))

        oGrid.SetSelection(7, 1, 7, 1)
        ' Rotation and the rich-text calls act on the selected cell, 7,1, which is 0-based (6, 0).
        oGrid.SetRotate(45)
        Assert.Equal(45, Ws.CreateAndGetCell(6, 0).Style.RotateAngle)
        oGrid.BoldRT("Bold ")
        ' Each rich-text call appends a run, so the cell text is the runs joined in order.
        oGrid.RegularRT("plain")
        Assert.Equal("Bold plain", oGrid.TextRC(7, 1))
    End Sub

    <Fact>
    Public Sub Job6_RowsAndColumns()
        oGrid.SetCellText(2, 2, "moved")
        ' Three rows inserted at row 2 push the old row 2 down to row 5; removing column 1 then
        ' moves column 2 into column 1.
        oGrid.InsertRows(2, 3)
        Assert.Equal("moved", oGrid.TextRC(5, 2))
        oGrid.RemoveColumns(1, 1)
        Assert.Equal("moved", oGrid.TextRC(5, 1))
        ' LastRow and LastCol are 0-based: the only content, at host 5,1, gives 4, 0.
        Assert.Equal({4, 0}, {oGrid.LastRow, oGrid.LastCol})

        oGrid.RowHeight(3) = 40
        oGrid.ColWidth(2) = 120
        Assert.Equal({40, 120}, {CInt(oGrid.RowHeight(3)), CInt(oGrid.ColWidth(2))})
        Assert.False(oGrid.IsAutoHeight(3))
        ' Rows chain together: each row's top is the previous row's bottom, and its bottom is its
        ' top plus its height.
        Assert.Equal(oGrid.RowBottom(2), oGrid.RowTop(3))
        Assert.Equal(oGrid.RowTop(3) + 40, oGrid.RowBottom(3))
        oGrid.Rowhidden(4) = True
        oGrid.Colhidden(3) = True
        Assert.True(oGrid.Cellhidden(4, 1))
        Assert.True(oGrid.Cellhidden(1, 3))
        oGrid.Rowhidden(4) = False
        Assert.False(oGrid.Rowhidden(4))

        ' Outline positions are the grid's own 0-based ones.
        oGrid.AddOutline(1, 10, 3, True)
        ' Start 10 and count 3 are 0-based rows 10 to 12, the host's rows 11 to 13, which the True
        ' argument leaves collapsed, so host row 14 stays visible.
        Assert.True(oGrid.Rowhidden(11) And oGrid.Rowhidden(13))
        Assert.False(oGrid.Rowhidden(14))
        oGrid.FixRowCol(2, 1)
        Dim nRow, nCol As Integer
        oGrid.GetFixPos(nRow, nCol)
        Assert.Equal({2, 1}, {nRow, nCol})
        oGrid.RowHeaderWidth = 70
        Assert.Equal(70, oGrid.RowHeaderWidth)
        oGrid.RowTag(2) = "tag"
        ' The default indexer reads back the row tag.
        Assert.Equal("tag", oGrid(2))
        oGrid.HeightControlToRow()
        ' After HeightControlToRow the grid is as tall as the last row's bottom plus one pixel per
        ' row.
        Assert.Equal(CInt(oGrid.RowBottom(oGrid.RowCount)) + oGrid.RowCount, oGrid.RGrid.Height)
    End Sub

    <Fact>
    Public Sub SetRowsHeight_KeepsTheSamePlaceInEachBlock()
        ' Row 5 is the 2nd row of its block of 3: rows 2, 5, 8... get the height, all others 0.
        oGrid.SetRowsHeight(5, 30, 3)
        Assert.Equal({0, 30, 0, 0, 30, 0, 0, 30}, Enumerable.Range(1, 8).Select(Function(r) CInt(oGrid.RowHeight(r))))
    End Sub

    <Fact>
    Public Sub Job7_FocusSelectionAndScrolling()
        oGrid.Row = 5
        oGrid.Col = 3
        Dim nRow, nCol, nRow2, nCol2 As Integer
        oGrid.GetActiveCell(nRow, nCol)
        Assert.Equal({5, 3, 5, 3}, {nRow, nCol, oGrid.ActiveRow, oGrid.ActiveCol})
        ' Moving to row 100 grows the sheet from 100 to 120 rows.
        oGrid.Row = 100
        Assert.Equal(120, oGrid.RowCount)
        oGrid.SetSelection(2, 2, 4, 5)
        oGrid.GetSelection(nRow, nCol, nRow2, nCol2)
        Assert.Equal({2, 2, 4, 5}, {nRow, nCol, nRow2, nCol2})
        ' ScrollToCell also makes the cell active.
        oGrid.ScrollToCell(60, 1)
        Assert.Equal(60, oGrid.ActiveRow)
    End Sub

    <Fact>
    Public Sub Job7_CtrlClicksCollectSkyBlueSelections()
        ' &HFF is red in this colour order, so A1 starts red.
        oGrid.SetPattern(&HFF, 1, 1, 1, 1)
        ClickCell(1, 1)
        ' With Ctrl held, the second click adds a selection, and the selected cells, A1 included,
        ' are painted SkyBlue.
        HoldCtrl(True)
        ClickCell(3, 2)
        Assert.Equal(2, oGrid.SelectionCount)
        Assert.Equal(Color.SkyBlue.ToArgb(), Ws.GetCellStyles(0, 0).BackColor.ToArgb())
        Dim nRow, nCol, nRow2, nCol2 As Integer
        ' Selection index 1 returns the Ctrl-clicked cell.
        oGrid.GetSelection2(1, nRow, nCol, nRow2, nCol2)
        Assert.Equal({3, 2, 3, 2}, {nRow, nCol, nRow2, nCol2})
        HoldCtrl(False)
        ' A plain click drops the extra selection, and A1 gets its red back.
        ClickCell(5, 5)
        Assert.Equal(1, oGrid.SelectionCount)
        Assert.Equal(Color.Red.ToArgb(), Ws.GetCellStyles(0, 0).BackColor.ToArgb())
        ' Mouse events give the host the grid's own 0-based cell; 1 is the left button.
        Assert.Equal({"CellMouseDown 2 1", "CellMouseUp 2 1 1"}, aEvents.Where(Function(e) e.Contains(" 2 1")))
    End Sub

    <Fact>
    Public Sub Job8_Sheets()
        oGrid.InsertSheet(2)
        Assert.Equal(2, oGrid.NumSheets)
        oGrid.Sheet = 2
        Assert.Equal(2, oGrid.Sheet)
        oGrid.SetCellText(1, 1, "second")
        Assert.Equal("second", oGrid.GetWorkSheet(2)(0, 0))
        Assert.Null(oGrid.GetWorkSheet(1)(0, 0))
        ' A 40-character name is cut to 31 characters.
        oGrid.SheetName(2) = New String("n"c, 40)
        Assert.Equal(31, oGrid.GetWorkSheet(2).Name.Length)
        ' After sheet 1 is deleted, the second sheet is the only one and is current.
        oGrid.DeleteSheet(1)
        Assert.Equal(1, oGrid.NumSheets)
        Assert.Equal("second", oGrid.TextRC(1, 1))
        Dim oRGrid = oGrid.RGrid
        ' DestroyR empties the workbook and disposes the control, so RGrid is kept beforehand to
        ' check the sheet count.
        oGrid.DestroyR()
        Assert.Equal(0, oRGrid.Worksheets.Count)
        Assert.True(oGrid.IsDisposed)
    End Sub

    <Fact>
    Public Sub Job13_EventsReachTheHostOneBased()
        oGrid.SetSelection(3, 2, 3, 2)
        Assert.Contains("SelChange", aEvents)
        oGrid.ControlSource = "src"
        oGrid.SetCellText(4, 2, "a long text for the column")
        ' Autofitting column 2 raises both AutoFitedColumnWidth and ColumnsWidthChanged with the
        ' 1-based column.
        oGrid.SetColWidthAuto(2, 2)
        oGrid.SetRowsHeight(2, 25, 1)
        oGrid.ScrollCurrentWorksheet(0, 100)
        oGrid.RaiseDrawCell()
        Assert.Contains("ControlSourceChanged", aEvents)
        Assert.Contains("AutoFitedColumnWidth 2", aEvents)
        Assert.Contains("ColumnsWidthChanged 2", aEvents)
        ' A block of 1 sets every row, and the event reports row 1 and a count of 100.
        Assert.Contains("RowsHeightChanged 1 100", aEvents)
        Assert.Contains(aEvents, Function(e) e.StartsWith("WorkSheetScrolled"))
        Assert.Contains(aEvents, Function(e) e.StartsWith("DrawCell"))

        ' Typing "x" and Enter into B3 edits the cell.
        Input("OnKeyPress", New KeyPressEventArgs("x"c))
        EnterEdit()
        ' The edit event carries host row 3, column 2 and the typed text.
        Assert.Contains("AfterCellEdit 3 2 x", aEvents)
        ' The host cancels Delete through NoDefault.
        oGrid.SetSelection(4, 2, 4, 2)
        ' The constructor's KeyDown handler sets NoDefault for Delete, so the cell keeps its text.
        Input("OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Contains($"KeyDown {CInt(Keys.Delete)}", aEvents)
        Assert.Equal("a long text for the column", oGrid.TextRC(4, 2))
    End Sub

    <Fact>
    Public Sub KeyPress_ConvertsCyrillicToTheHostsCodePageAndBack()
        ' An 8-bit code typed into a cell becomes the letter.
        oGrid.SetSelection(2, 2, 2, 2)
        ' After Enter, the 8-bit code 192 typed here is stored as U+0410.
        Input("OnKeyPress", New KeyPressEventArgs(ChrW(192)))
        EnterEdit()
        Assert.Equal(ChrW(1040), oGrid.TextRC(2, 2))
        ' The host gets the 8-bit code of a typed letter; Ctrl is reported as 2.
        Input("OnKeyPress", New KeyPressEventArgs(ChrW(1040)))
        HoldCtrl(True)
        Input("OnKeyPress", New KeyPressEventArgs(ChrW(1103)))
        Assert.Equal({"KeyPress 192 0", "KeyPress 192 0", "KeyPress 255 2"}, aEvents.Where(Function(e) e.StartsWith("KeyPress")))
    End Sub

    <Fact>
    Public Sub Job14_ToolStripsAndMenusActOnTheSelectionAndUndo()
        oGrid.SetCellText(2, 2, "0.5")
        oGrid.SetSelection(2, 2, 3, 3)
        ' Strip actions apply to the current selection and go through the grid's undo stack, so
        ' undo and redo turn bold off and on again.
        Item("boldToolStripButton").PerformClick()
        Assert.True(Ws.GetCellStyles(2, 2).Bold)
        Item("undoToolStripButton").PerformClick()
        Assert.False(Ws.GetCellStyles(2, 2).Bold)
        Item("redoToolStripButton").PerformClick()
        Assert.True(Ws.GetCellStyles(2, 2).Bold)

        ' PerformButtonClick runs the split button's main action rather than opening its
        ' drop-down.
        CType(Item("allSolidToolStripSplitButton"), ToolStripSplitButton).PerformButtonClick()
        Assert.Equal(BorderLineStyle.Solid, Ws.GetRangeBorders(New RangePosition(2, 2, 1, 1)).Top.Style)
        Item("cellMergeToolStripButton").PerformClick()
        Assert.True(oGrid.isMergedCell(2, 2))
        ' Index 1 is Number; 0.5 then shows with two decimals in the current culture.
        CType(Item("formatCellStripDropDownButton"), ToolStripComboBox).SelectedIndex = 1
        Assert.Equal(0.5.ToString("0.00"), oGrid.TextRC(2, 2))
        ' The header action colours worksheet cell (1, 1) with RGB 255, 204, 153; after these
        ' edits Modified is true.
        Item("createHeader").PerformClick()
        Assert.Equal(Color.FromArgb(255, 204, 153).ToArgb(), Ws.GetCellStyles(1, 1).BackColor.ToArgb())
        Assert.True(oGrid.Modified)

        oGrid.SetCellText(6, 1, "row 6")
        oGrid.SetSelection(5, 1, 5, 50)
        ' DelRow on the row header menu deletes the fully selected row 5, so row 6 moves up.
        oGrid.RGrid.RowHeaderContextMenuStrip.Items("DelRow").PerformClick()
        Assert.Equal("row 6", oGrid.TextRC(5, 1))
    End Sub

    <Fact>
    Public Sub Job15_Settings()
        oGrid.ShowGridLines = False
        oGrid.ShowRowHeading = False
        oGrid.ShowColHeading = False
        Assert.All({WorksheetSettings.View_ShowGridLine, WorksheetSettings.View_ShowRowHeader, WorksheetSettings.View_ShowColumnHeader}, Sub(f) Assert.False(Ws.HasSettings(f)))
        ' Read-only editing also hides the value box, turns off automatic cell formatting and
        ' disables the row header menu.
        oGrid.EditReadOnly = True
        Assert.True(Ws.HasSettings(WorksheetSettings.Edit_ReadOnly))
        Assert.False(oGrid.oCellValueVisible)
        Assert.False(oGrid.AutoFormatCell)
        Assert.False(oGrid.RGrid.RowHeaderContextMenuStrip.Enabled)
        oGrid.View_ShowScrolls = False
        Assert.False(oGrid.RGrid.HasSettings(WorkbookSettings.View_ShowScrolls))
        oGrid.sfVisible = False
        Assert.False(oGrid.RGrid.Visible)
        oGrid.sfVisible = True

        oGrid.EditReadOnly = False
        oGrid.oCellValueVisible = True
        ' With the value box shown, the grid sits more than 20 pixels below the strips; with it
        ' hidden, the grid starts right at their height.
        Assert.True(oGrid.RGrid.Top > oGrid.Controls.OfType(Of ToolStrip)().Sum(Function(s) s.Height) + 20)
        oGrid.oCellValueVisible = False
        Assert.Equal(oGrid.Controls.OfType(Of ToolStrip)().Sum(Function(s) s.Height), oGrid.RGrid.Top)
    End Sub

    <Fact>
    Public Sub Job16_CellAttributesForTheHost()
        oGrid.sfFormula(2, 3) = "SUM(A1)"
        oGrid.hasSfFormula(2, 3) = True
        ' These members write host attributes onto the ReoGrid cell at 0-based (1, 2), read back
        ' below.
        oGrid._FMD(2, 3) = 7
        oGrid._sfLen(2, 3) = 10
        oGrid._sfDec(2, 3) = 2
        oGrid._sfType(2, 3) = "N"
        oGrid._sfRecno(2, 3) = 42
        oGrid.isReadOnly(2, 3) = True
        Dim oCell = Ws.CreateAndGetCell(1, 2)
        Assert.Equal({"SUM(A1)", "True", "7", "10", "2", "N", "42", "True"},
                     {oCell.SfFormula, oCell._hasSfFormula.ToString(), oCell._FMD.ToString(), oCell._sfLen.ToString(), oCell._sfDec.ToString(), oCell._sfType, oCell._sfRecNo.ToString(), oCell.IsReadOnly.ToString()})
        oGrid.ColWidth(1) = 50
        oGrid.ColWidth(2) = 70
        ' CellWidth(1, 2) is column 2's width, and CellLeftPosition(1, 3) is the 50 + 70 of the
        ' columns before column 3.
        Assert.Equal({70.0F, 120.0F}, {oGrid.CellWidth(1, 2), oGrid.CellLeftPosition(1, 3)})
        Assert.True(oGrid.isValidCell(2, 3))
        oGrid.ColControlSource(3) = "field"
        ' Host column 3 is 0-based column header 2.
        Assert.Equal("field", Ws.ColumnHeaders(2).ControlSource)
    End Sub

    <Fact>
    Public Sub PrintPreviewDlg_PageBoxMovesThePreview()
        Using oDlg As New Global.dorraLix.PrintPreviewDlg
            oDlg.PageUpDown.Maximum = 3
            ' Page 3 in the 1-based box shows as StartPage 2.
            oDlg.PageUpDown.Value = 3
            Assert.Equal(2, oDlg.PrintPreviewControl.StartPage)
        End Using
    End Sub

    <Fact>
    Public Sub Job17_RegisterWritesTheControlKeysAndUnregisterRemovesThem()
        Dim cKey = "Software\Classes\CLSID\" & Global.dorraLix.ComRegistration.Clsid(GetType(Global.dorraLix.dorraLix))
        ' Unregister sits in Finally so the keys are removed even when a check fails.
        Global.dorraLix.dorraLix.Register(GetType(Global.dorraLix.dorraLix))
        Try
            Assert.NotNull(Registry.CurrentUser.OpenSubKey(cKey & "\Control"))
            ' The ProgId is the same name the example host passes to CreateObject.
            Assert.Equal("sfSpk.dorraLix", Registry.CurrentUser.OpenSubKey(cKey & "\ProgID").GetValue(""))
            Assert.Equal(Global.dorraLix.ComRegistration.Clsid(GetType(Global.dorraLix.dorraLix)), Registry.CurrentUser.OpenSubKey("Software\Classes\sfSpk.dorraLix\CLSID").GetValue(""))
        Finally
            Global.dorraLix.dorraLix.Unregister(GetType(Global.dorraLix.dorraLix))
        End Try
        ' Both the CLSID tree and the ProgId key must be gone after Unregister.
        Assert.Null(Registry.CurrentUser.OpenSubKey(cKey))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Classes\sfSpk.dorraLix"))
    End Sub

End Class
