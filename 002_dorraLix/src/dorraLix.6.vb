' Wraps a ReoGrid spreadsheet control in a user control that offers 1-based row and column helpers
' for focus, selection, copying and pasting, registers custom formula functions, and drives
' saving, printing and print preview. Most helpers act on CurWS or on the grid's current
' worksheet. The save, print and preview paths share one pattern: scale the column widths down (by
' NRatio or 1.04166), let AutoFitPage lay out the pages, then scale the widths back. Print and
' SaveFile also snapshot sheet state around the operation and restore it afterwards, such as the
' printable range, print settings and header visibility.
Imports System.ComponentModel
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Rendering
Imports unvell.ReoGrid.Formula
Imports System.Runtime.InteropServices
Imports unvell.ReoGrid.Print
Imports unvell.ReoGrid.Graphics

Partial Public Class dorraLix
    Inherits System.Windows.Forms.UserControl

    Private isUIUpdating As Boolean = False
    Dim _aSelection(0) As ListSelection
    Public _ShowGridProp As Boolean = False
    Private WithEvents cbHideZero As New CheckBox
    Private WithEvents DecimalPlaces As New NumericUpDown
    Public EventObj As New EventObj
    ' Screen column widths over printed ones (the screen's DPI over 96): Print and SaveFile
    ' divide the widths by it before fitting the pages and multiply them back after.
    Public NRatio As Single = GetDpiRatio()

    ''' <summary>
    ''' Reads the horizontal DPI of a desktop graphics context and divides it by 96, so a 144 DPI
    ''' screen gives 1.5 and a 96 DPI screen gives 1.
    ''' </summary>
    Private Shared Function GetDpiRatio() As Single
        Using g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
            Return g.DpiX / 96
        End Using
    End Function

    ''' <summary>
    ''' Sets up the default sheet with 100 rows, 50 columns, 160-pixel sheet tabs and no horizontal
    ''' scroll bar. It then appends the hidden decimal-places and hide-zero controls to the font
    ''' toolbar and registers the custom formula functions.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ReoGridControl.SheetTabWidth = 160
        CurWS = ReoGridControl.CurrentWorksheet
        CurWS.RowCount = 100
        CurWS.ColumnCount = 50
        ReoGridControl.SetSettings(WorkbookSettings.View_ShowHorScroll, False)
        Dim wr As New RangePosition
        wr.Col = 0
        wr.Cols = CurWS.ColumnCount - 1
        wr.Row = 0
        wr.Rows = CurWS.RowCount - 1


        ' The order of the inserts fixes the toolbar layout: separator, decimal-places box,
        ' separator, hide-zero check box, each appended at the end. Both hosted controls start
        ' hidden.
        fontToolStrip.Items.Insert(fontToolStrip.Items.Count, New ToolStripSeparator)
        Dim nud As New ToolStripControlHost(DecimalPlaces)
        DecimalPlaces.Visible = False
        fontToolStrip.Items.Insert(fontToolStrip.Items.Count, nud)
        fontToolStrip.Items.Insert(fontToolStrip.Items.Count, New ToolStripSeparator)
        Dim cbZ As New ToolStripControlHost(cbHideZero)
        cbHideZero.Text = "Hide Zero"
        cbHideZero.Visible = False
        fontToolStrip.Items.Insert(fontToolStrip.Items.Count, cbZ)

        If ShowGridProp Then
            LoadFont()
        End If

        ' CustomFunctions is reached through the FormulaExtension type, so these registrations are
        ' shared by every instance and each new control overwrites the same entries. iif returns
        ' args(1) as a Double when args(0) is true and args(2) otherwise; a call with no arguments
        ' yields 0.
        FormulaExtension.CustomFunctions("iif") = Function(cell As Cell, args As Object())
                                                      If args.Length < 1 Then
                                                          Return 0
                                                      Else
                                                          Return If(args(0), CDbl(args(1)), CDbl(args(2)))
                                                      End If
                                                  End Function

        ' Math.Round with a digit count rounds halves to even, so round(2.5, 0) gives 2 and
        ' round(3.5, 0) gives 4. The second argument is converted to Short before use.
        FormulaExtension.CustomFunctions("round") = Function(cell As Cell, args As Object())
                                                        If args.Length < 1 Then
                                                            Return 0
                                                        Else
                                                            Return Math.Round(CDbl(args(0)), CShort(args(1)))
                                                        End If
                                                    End Function

        ' args(0) is the subtotal code and each later argument is a range. Only visible cells take
        ' part: code 109 adds the cells whose data parses as a number, code 102 adds one for every
        ' visible cell whatever it holds, and any other code leaves the total at 0. Example:
        ' SUBTOTAL(109, A1:A3) with A1=2, A2 hidden and A3=5 returns 7.
        FormulaExtension.CustomFunctions("SUBTOTAL") = Function(cell As Cell, args As Object())
                                                           Dim total As Double = 0, nValue As Double = 0, args1 As RangePosition
                                                           For i As Integer = 1 To args.Length - 1
                                                               args1 = args(i)
                                                               For r As Integer = args1.Row To args1.EndRow
                                                                   For c As Integer = args1.Col To args1.EndCol
                                                                       Dim diCell As Cell = cell.Worksheet.CreateAndGetCell(r, c)
                                                                       If diCell.IsVisible Then
                                                                           Select Case args(0).ToString
                                                                               Case "109"
                                                                                   If Double.TryParse(diCell.Data, nValue) Then total += nValue
                                                                               Case "102"
                                                                                   total += 1
                                                                               Case Else
                                                                           End Select
                                                                       End If
                                                                   Next
                                                               Next
                                                           Next
                                                           Return total
                                                       End Function

        ' args(1) is the search range, args(2) the text to match and args(3) the sum range. Each
        ' search cell whose data, as a string, equals the text exactly adds the number in the same
        ' row of the sum range's first column, if that cell is visible and numeric. Example: B1:B3
        ' = x, y, x with C1:C3 = 1, 2, 4 and text x gives 5.
        FormulaExtension.CustomFunctions("SUMIF") = Function(cell As Cell, args As Object())
                                                        Dim nSumSsum As Double = 0.0, nValue As Double = 0.0
                                                        Dim RangeSearch As RangePosition = args(1), RangeSum As RangePosition = args(3)
                                                        Dim StrSearch As String = args(2)
                                                        For r As Integer = RangeSearch.Row To RangeSearch.EndRow
                                                            For c As Integer = RangeSearch.Col To RangeSearch.EndCol
                                                                If Convert.ToString(cell.Worksheet.CreateAndGetCell(r, c).Data) = StrSearch Then
                                                                    Dim diCell As Cell = cell.Worksheet.CreateAndGetCell(r, RangeSum.Col)
                                                                    If diCell.IsVisible And Double.TryParse(diCell.Data, nValue) Then nSumSsum += nValue
                                                                End If
                                                            Next
                                                        Next
                                                        Return nSumSsum
                                                    End Function
    End Sub

    Public Sub LoadFile(ByVal cFile As String)
        ReoGridControl.Load(cFile)
    End Sub

    ''' <summary>
    ''' Unlike the position helpers below, nRow and nCol pass straight to the worksheet as 0-based
    ''' indexes, and the 2-D array is written starting at that cell.
    ''' </summary>
    Public Sub SetArrayData(ByVal nRow As Integer, ByVal nCol As Integer, ByVal aData(,) As Object)
        CurWS.SetCellData(nRow, nCol, aData)
    End Sub

    ''' <summary>
    ''' With lExcel False this is a plain save. With lExcel True, each sheet's column widths are
    ''' divided by NRatio, the pages are refitted, print settings and header visibility are
    ''' snapshotted, headers are forced on, and the widths are multiplied back before saving; after
    ''' the save the snapshots are restored. Example with NRatio 1.25: a 100-pixel column becomes 80
    ''' for page fitting and 100 again in the saved file.
    ''' </summary>
    Public Sub SaveFile(ByVal cFile As String, Optional ByVal lExcel As Boolean = False)
        Dim aPrintSettings(ReoGridControl.Worksheets.Count - 1) As PrintSettings
        Dim aSheetSettings(ReoGridControl.Worksheets.Count - 1) As sfSheetSettings
        If lExcel Then
            For i As Integer = 0 To ReoGridControl.Worksheets.Count - 1
                ReoGridControl.Worksheets(i).SetColumnsWidth(0, ReoGridControl.Worksheets(i).MaxContentCol - 1, Function(column) Math.Round(ReoGridControl.Worksheets(i).ColumnHeaders(column).Width / NRatio))
            Next
            AutoFitPage(True)
            For i As Integer = 0 To ReoGridControl.Worksheets.Count - 1
                ' The clone is taken after AutoFitPage, so the restore after saving keeps the
                ' fitted layout but undoes the fitToPage change made below.
                aPrintSettings(i) = ReoGridControl.Worksheets(i).PrintSettings.Clone
                aSheetSettings(i) = New sfSheetSettings
                aSheetSettings(i).ShowColHeading = ReoGridControl.Worksheets(i).HasSettings(WorksheetSettings.View_ShowColumnHeader)
                aSheetSettings(i).ShowRowHeading = ReoGridControl.Worksheets(i).HasSettings(WorksheetSettings.View_ShowRowHeader)
                ReoGridControl.Worksheets(i).SetSettings(WorksheetSettings.View_ShowColumnHeader, True)
                ReoGridControl.Worksheets(i).SetSettings(WorksheetSettings.View_ShowRowHeader, True)
                ' A sheet marked fit-to-page that has a scaling above 1 is saved with fitToPage 0;
                ' the restore after saving sets the flag back to 1.
                If ReoGridControl.Worksheets(i).PrintSettings.PageScaling > 1 And ReoGridControl.Worksheets(i).PrintSettings.fitToPage = 1 Then
                    ReoGridControl.Worksheets(i).PrintSettings.fitToPage = 0
                End If
            Next
            ' Widths return to screen size before Save, so the file holds the on-screen widths
            ' while the page layout above was computed from the scaled-down ones.
            For i As Integer = 0 To ReoGridControl.Worksheets.Count - 1
                ReoGridControl.Worksheets(i).SetColumnsWidth(0, ReoGridControl.Worksheets(i).MaxContentCol - 1, Function(column) ReoGridControl.Worksheets(i).ColumnHeaders(column).Width * NRatio)
            Next
        End If
        ReoGridControl.Save(cFile)
        If lExcel Then
            For i As Integer = 0 To ReoGridControl.Worksheets.Count - 1
                ReoGridControl.Worksheets(i).PrintSettings = aPrintSettings(i)
                ReoGridControl.Worksheets(i).SetSettings(WorksheetSettings.View_ShowColumnHeader, aSheetSettings(i).ShowColHeading)
                ReoGridControl.Worksheets(i).SetSettings(WorksheetSettings.View_ShowRowHeader, aSheetSettings(i).ShowRowHeading)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Gives height nHeight to one row in every block of nRowsInline rows, the row at the same
    ''' position in its block as nRow, and height 0 to all others. Example: nRow 5 and nRowsInline 3
    ''' give Ceiling(5/3)*3-3+1 = 4, the block's first row. Then i = 5-4+1 = 2, so rows with r Mod 3
    ''' = 1 (0-based 1, 4, 7, that is 1-based 2, 5, 8) get nHeight.
    ''' </summary>
    Public Sub SetRowsHeight(ByVal nRow As Integer, ByVal nHeight As Single, ByVal nRowsInline As Integer)
        Dim i As Integer
        i = Math.Ceiling(nRow / nRowsInline) * nRowsInline - nRowsInline + 1
        i = nRow - i + 1
        CurWS.SetRowsHeight(0, CurWS.RowCount, Function(r As Integer) If(r Mod nRowsInline = i - 1, nHeight, 0), False)
    End Sub

    ''' <summary>
    ''' Fits each 1-based row from nRow1 to nRow2 to its content, then clears IsAutoHeight so the
    ''' fitted value stays as a fixed height.
    ''' </summary>
    Public Sub SetRowHeightAuto(ByRef nRow1 As Integer, ByRef nCol1 As Integer, ByRef nRow2 As Integer, ByRef nCol2 As Integer, ByRef bAutoHeight As Boolean)
        For i As Integer = nRow1 - 1 To nRow2 - 1
            ReoGridControl.CurrentWorksheet.AutoFitRowHeight(i)
            ReoGridControl.CurrentWorksheet.RowHeaders(i).IsAutoHeight = False
        Next
    End Sub

    ''' <summary>
    ''' Fits each 1-based column from nCol1 to nCol2, optionally only over rows nRowStart to
    ''' nEndRow, then clears IsAutoWidth to keep the fitted width. A row bound of -1 is passed on
    ''' unchanged and any other value is shifted to 0-based. Because the bounds are ByRef, the
    ''' caller's variables come back shifted too, so 3 returns as 2.
    ''' </summary>
    Public Sub SetColWidthAuto(ByRef nCol1 As Integer, ByRef nCol2 As Integer, Optional ByRef onlyBigSide As Boolean = False, Optional ByRef nRowStart As Integer = -1, Optional ByRef nEndRow As Integer = -1)
        Dim i As Integer
        nRowStart = IIf(nRowStart = -1, -1, nRowStart - 1)
        nEndRow = IIf(nEndRow = -1, -1, nEndRow - 1)
        For i = nCol1 - 1 To nCol2 - 1
            ReoGridControl.CurrentWorksheet.AutoFitColumnWidth(i, False, onlyBigSide, nRowStart, nEndRow)
            ReoGridControl.CurrentWorksheet.ColumnHeaders(i).IsAutoWidth = False
        Next

    End Sub

    ''' <summary>
    ''' Reports the focused cell 1-based: focus at 0-based (4, 2) comes back as row 5, column 3.
    ''' </summary>
    Public Sub GetActiveCell(ByRef nRow As Integer, ByRef nCol As Integer)
        Dim oPos As CellPosition
        oPos = ReoGridControl.CurrentWorksheet.FocusPos
        nRow = oPos.Row + 1
        nCol = oPos.Col + 1
    End Sub
    ''' <summary>
    ''' Inverse of GetActiveCell: takes a 1-based row and column and moves the focus there.
    ''' </summary>
    Public Sub SetActiveCell(ByVal nRow As Integer, ByVal nCol As Integer)
        ReoGridControl.CurrentWorksheet.FocusPos = New unvell.ReoGrid.CellPosition(nRow - 1, nCol - 1)
    End Sub

    ''' <summary>
    ''' Converts 1-based inclusive corners to a start plus row and column counts. Example: (2, 1) to
    ''' (4, 3) becomes start (1, 0) with 3 rows and 3 columns.
    ''' </summary>
    Public Sub SetSelection(ByVal nRow1 As Integer, ByVal nCol1 As Integer, ByVal nRow2 As Integer, ByVal nCol2 As Integer)
        ReoGridControl.CurrentWorksheet.SelectionRange = New unvell.ReoGrid.RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1)
    End Sub

    ''' <summary>
    ''' Reports the selection with 1-based inclusive corners taken from EndRow and EndCol, so its
    ''' output round-trips with SetSelection.
    ''' </summary>
    Public Sub GetSelection(ByRef nRow1 As Integer, ByRef nCol1 As Integer, ByRef nRow2 As Integer, ByRef nCol2 As Integer)
        Dim oPos As RangePosition = ReoGridControl.CurrentWorksheet.SelectionRange
        nRow1 = oPos.Row + 1
        nCol1 = oPos.Col + 1
        nRow2 = oPos.EndRow + 1
        nCol2 = oPos.EndCol + 1
    End Sub

    ''' <summary>
    ''' Reads stored selection nSelection from _aSelection, which is declared here with a single
    ''' slot at index 0, and returns its corners 1-based.
    ''' </summary>
    Public Sub GetSelection2(ByVal nSelection As Integer, ByRef nRow1 As Integer, ByRef nCol1 As Integer, ByRef nRow2 As Integer, ByRef nCol2 As Integer)
        nRow1 = _aSelection(nSelection).Selection.Row + 1
        nCol1 = _aSelection(nSelection).Selection.Col + 1
        nRow2 = _aSelection(nSelection).Selection.EndRow + 1
        nCol2 = _aSelection(nSelection).Selection.EndCol + 1
    End Sub

    ''' <summary>
    ''' Copies a 1-based inclusive block from the current sheet of another grid control into this
    ''' control's current sheet at the target block. Both blocks are converted to a start plus
    ''' counts as in SetSelection.
    ''' </summary>
    Public Sub CopyPaste(ByVal oSource As unvell.ReoGrid.ReoGridControl, ByVal nSStartRow As Integer, ByVal nSStartCol As Integer, ByVal nSEndRow As Integer, ByVal nSEndCol As Integer _
                         , ByVal nTStartRow As Integer, ByVal nTStartCol As Integer, ByVal nTEndRow As Integer, ByVal nTEndCol As Integer)
        Dim oRange1 As New RangePosition(nSStartRow - 1, nSStartCol - 1, nSEndRow - nSStartRow + 1, nSEndCol - nSStartCol + 1)
        Dim RG As PartialGrid = oSource.CurrentWorksheet.GetPartialGrid(oRange1)
        Dim oRange2 As New RangePosition(nTStartRow - 1, nTStartCol - 1, nTEndRow - nTStartRow + 1, nTEndCol - nTStartCol + 1)
        ReoGridControl.CurrentWorksheet.SetPartialGrid(oRange2, RG)
    End Sub

    ''' <summary>
    ''' Returns the 1-based inclusive block of the current sheet as a PartialGrid, which PasteRange
    ''' can write back elsewhere.
    ''' </summary>
    Public Function CopyRange(ByVal nStartRow As Integer, ByVal nStartCol As Integer, ByVal nEndRow As Integer, ByVal nEndCol As Integer)
        Dim oRange1 As New RangePosition(nStartRow - 1, nStartCol - 1, nEndRow - nStartRow + 1, nEndCol - nStartCol + 1)
        Dim RG As PartialGrid = ReoGridControl.CurrentWorksheet.GetPartialGrid(oRange1)
        Return RG
    End Function
    ''' <summary>
    ''' Writes oData into the 1-based block, first growing the sheet so that at least 20 rows lie
    ''' beyond nEndRow; a 100-row sheet with nEndRow 95 grows to 115. A nonzero nFontColor is read
    ''' as a packed integer with red in the low byte, green in the next and blue in the third, so
    ''' 255 is red and 65280 green. A value of 0 leaves the styles unchanged.
    ''' </summary>
    Public Sub PasteRange(ByVal nStartRow As Integer, ByVal nStartCol As Integer _
                            , ByVal nEndRow As Integer, ByVal nEndCol As Integer, ByRef oData As PartialGrid, Optional ByVal nFontColor As Integer = 0)
        Dim Ws As Worksheet = ReoGridControl.CurrentWorksheet
        Dim RgPos As New RangePosition(nStartRow - 1, nStartCol - 1, nEndRow - nStartRow + 1, nEndCol - nStartCol + 1)
        If Ws.RowCount < nEndRow + 20 Then
            Ws.RowCount = nEndRow + 20
        End If
        Ws.SetPartialGrid(RgPos, oData)
        If nFontColor <> 0 Then
            Dim style As New WorksheetRangeStyle()
            style.Flag = PlainStyleFlag.TextColor
            style.TextColor = Color.FromArgb(nFontColor And 255, (nFontColor \ 256L) And 255L, (nFontColor \ 65536L) And 255L)
            Ws.SetRangeStyles(RgPos, style)
        End If
    End Sub

    ''' <summary>
    ''' Acts only when all four arguments are -1, and then clears the whole sheet. It removes the
    ''' printable range, page breaks, row and column groups and frozen panes, deletes i rows from
    ''' the top (one more than MaxContentRow, capped at RowCount - 1), and resets the sheet to 100
    ''' rows.
    ''' </summary>
    Public Sub ClearRange(ByVal nStartRow As Integer, ByVal nStartCol As Integer _
                            , ByVal nEndRow As Integer, ByVal nEndCol As Integer)

        Dim i As Integer
        If nStartRow = -1 And nStartCol = -1 And nEndRow = -1 And nEndCol = -1 Then
            i = Math.Min(CurWS.RowCount - 1, CurWS.MaxContentRow + 1)

            CurWS.PrintableRange = RangePosition.Empty
            CurWS.ClearAllPageBreaks()
            CurWS.UngroupAllRows()
            CurWS.UngroupAllColumns()
            CurWS.FreezeToCell(0, 0)

            CurWS.DeleteRows(0, i)
            CurWS.RowCount = 100

        End If
    End Sub
    ''' <summary>
    ''' Redirects the control's Refresh to the grid so callers repaint the sheet.
    ''' </summary>
    Public Overrides Sub Refresh()
        ReoGridControl.Refresh()
    End Sub

    ''' <summary>
    ''' nSheet is 1-based, so 1 returns the first worksheet.
    ''' </summary>
    Public Function GetWorkSheet(ByVal nSheet As Integer) As Object
        Return ReoGridControl.Worksheets(nSheet - 1)
    End Function

    ''' <summary>
    ''' Prints either the whole workbook or the current sheet and returns a printer name. For sheets
    ''' not set to fit to page, column widths are divided by NRatio beforehand and multiplied back
    ''' afterwards, and the current sheet's printable range is reset to its content range at the
    ''' end. The returned name is the one picked in the dialog when a single-sheet print went ahead;
    ''' otherwise it is cPrinterName.
    ''' </summary>
    Public Function Print(Optional ByVal bShowDlg As Boolean = True, Optional ByVal bAllWS As Boolean = False, Optional ByVal cPrinterName As String = "" _
                          , Optional ByVal nWidth As Integer = 0, Optional ByVal nHeight As Integer = 0)
        Dim strPrinter As String = cPrinterName, PrintRng As RangePosition, RangePS As Boolean = False
        ' With bAllWS False the loop runs once and works on CurWS alone.
        For i As Integer = 0 To IIf(bAllWS, ReoGridControl.Worksheets.Count - 1, 0)
            Dim oWS As Worksheet = IIf(bAllWS, ReoGridControl.Worksheets(i), CurWS)
            If oWS.PrintSettings.fitToPage <> 1 Then
                oWS.SetColumnsWidth(0, oWS.MaxContentCol - 1, Function(column) oWS.ColumnHeaders(column).Width / NRatio)
            End If

        Next
        ' Captured before any change, so the closing lines can restore the printable range after a
        ' Selection print has narrowed it.
        PrintRng = New RangePosition(0, 0, CurWS.MaxContentRow + 1, CurWS.MaxContentCol + 1)
        AutoFitPage(bAllWS)
        If bAllWS Then
            ' Workbook print shows no dialog; a nonempty printer name and a nonzero nWidth
            ' override the defaults. PaperSize takes width and height in hundredths of an inch.
            Dim psx As PrintSession = ReoGridControl.CreatePrintSession()

            If Not String.IsNullOrEmpty(cPrinterName) Then
                psx.PrintDocument.PrinterSettings.PrinterName = cPrinterName
            End If
            If nWidth <> 0 Then
                psx.PrintDocument.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("UserPS", nWidth, nHeight)
            End If
            psx.Print()
            psx.Dispose()
        Else
            CurWS = ReoGridControl.CurrentWorksheet

            ' The new PrintDocument is replaced at once by the sheet's print-session document,
            ' which is the one that gets printed.
            Dim printDoc As New System.Drawing.Printing.PrintDocument()
            printDoc = CurWS.CreatePrintSession().PrintDocument
            ' Page bounds are set to 1 through PrintPageCounts while the range ends up as
            ' AllPages. The dialog therefore opens on all pages but offers the full span if the
            ' user switches to a page range.
            printDoc.PrinterSettings.MaximumPage = CurWS.PrintPageCounts
            printDoc.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages
            printDoc.PrinterSettings.FromPage = 1
            printDoc.PrinterSettings.ToPage = CurWS.PrintPageCounts
            printDoc.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.AllPages


            Dim printDialog As New PrintDialog()
            printDialog.Document = printDoc
            printDialog.UseEXDialog = True
            printDialog.AllowSomePages = True
            printDialog.AllowCurrentPage = True
            printDialog.AllowPrintToFile = False
            printDialog.AllowSelection = True

            ' Use only when printer was really assigned to variable cPrinterName
            If Not String.IsNullOrEmpty(strPrinter) Then
                printDialog.PrinterSettings.PrinterName = strPrinter
            End If

            ' With bShowDlg False the dialog is never shown, and the job goes out with the
            ' dialog's settings, which carry cPrinterName when one was given.
            Dim bPrintDialog As Boolean = False
            If bShowDlg Then
                bPrintDialog = (printDialog.ShowDialog() = Windows.Forms.DialogResult.OK)
            Else
                bPrintDialog = True
            End If
            If bPrintDialog Then
                printDoc.PrinterSettings = printDialog.PrinterSettings
                Select Case printDialog.PrinterSettings.PrintRange
                    Case System.Drawing.Printing.PrintRange.SomePages
                        Dim printed = (printDialog.PrinterSettings.ToPage - printDialog.PrinterSettings.FromPage) + 1
                        Dim byPage As Integer = 0, startedFromPage As Integer = 0, dbPageIndex As Integer = 1
                        ' The callback returns True for every page, so the iteration is never cut
                        ' short.
                        CurWS.IteratePrintPages(Function(rng)
                                                    byPage += 1
                                                    dbPageIndex += 1
                                                    ' return false to stop printing
                                                    Return True
                                                End Function)
                    Case System.Drawing.Printing.PrintRange.CurrentPage
                        Dim nFocusRow As Integer = CurWS.FocusPos.Row
                        ' The callback returns True only for pages whose row span contains the row
                        ' that had focus when printing started.
                        CurWS.IteratePrintPages(Function(rng)
                                                    Return nFocusRow >= rng.Row AndAlso nFocusRow <= rng.EndRow
                                                End Function)
                    ' Selection print narrows the printable range to the selection and re-splits
                    ' the pages. RangePS makes the closing lines split again once the full range
                    ' is restored.
                    Case System.Drawing.Printing.PrintRange.Selection
                        RangePS = True
                        CurWS.PrintableRange = CurWS.SelectionRange
                        CurWS.AutoSplitPage()
                    Case System.Drawing.Printing.PrintRange.AllPages

                End Select
                printDoc.Print()
                strPrinter = printDialog.PrinterSettings.PrinterName
            End If

            printDoc.Dispose()
            printDialog.Dispose()
        End If
        ' Mirrors the loop before printing, multiplying the same widths back by NRatio.
        For i As Integer = 0 To IIf(bAllWS, ReoGridControl.Worksheets.Count - 1, 0)
            Dim oWS As Worksheet = IIf(bAllWS, ReoGridControl.Worksheets(i), CurWS)
            If oWS.PrintSettings.fitToPage <> 1 Then
                oWS.SetColumnsWidth(0, oWS.MaxContentCol - 1, Function(column) oWS.ColumnHeaders(column).Width * NRatio)
            End If
        Next
        CurWS.PrintableRange = PrintRng ' For Reverse Select
        If RangePS Then CurWS.AutoSplitPage()

        Return strPrinter
    End Function

    ''' <summary>
    ''' Parallel.For from 0 to 1 runs its body once and waits for it, so the worker stays busy until
    ''' the preview dialog closes.
    ''' </summary>
    Sub BackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles backgroundWorker1.DoWork
        Dim nHwnd As Integer = e.Argument
        System.Threading.Tasks.Parallel.For(0, 1, Sub(i)
                                                       PrintPreview2()
                                                   End Sub)

    End Sub

    ''' <summary>
    ''' Starts the preview on the background worker with nHwnd as the worker argument, then returns
    ''' at once.
    ''' </summary>
    Public Sub PrintPreviewBG(Optional ByVal nHwnd As Integer = 0)
        backgroundWorker1.RunWorkerAsync(nHwnd)
    End Sub

    ''' <summary>
    ''' Shows a maximized preview of the current sheet. For sheets not fitted to page, widths are
    ''' multiplied by 1.04166 and rounded before pagination, then divided back afterwards: 96
    ''' becomes CInt(99.999) = 100, then CInt(100 / 1.04166) = 96. A nonzero nHwnd makes that native
    ''' window the dialog's owner. Any exception is caught and dropped, so callers see no error.
    ''' </summary>
    Public Sub PrintPreview(Optional ByVal nHwnd As Integer = 0)
        Try
            If CurWS.PrintSettings.fitToPage <> 1 Then
                CurWS.SetColumnsWidth(0, CurWS.MaxContentCol - 1, Function(column) CInt((CurWS.ColumnHeaders(column).Width * 1.04166)))
            End If
            CurWS = ReoGridControl.CurrentWorksheet
            Dim ps As PrintSession = CurWS.CreatePrintSession(True)
            AutoFitPage(False)
            Dim Pfrm As New PrintPreviewDlg
            Pfrm.PageUpDown.Maximum = CurWS.PrintPageCounts
            Pfrm.PageUpDown.Value = 1
            Pfrm.PrintPreviewControl.Document = ps.PrintDocument
            Pfrm.PrintPreviewControl.SetBounds(200, 200, 1024, 768)
            Pfrm.PrintPreviewControl.AutoZoom = True
            Pfrm.WindowState = FormWindowState.Maximized

            If nHwnd Then
                Dim NSource = New Win32WindowWrapper(nHwnd)
                Pfrm.ShowDialog(NSource)
            Else
                Pfrm.ShowDialog()
            End If
            If CurWS.PrintSettings.fitToPage <> 1 Then
                CurWS.SetColumnsWidth(0, CurWS.MaxContentCol - 1, Function(column) CInt(CurWS.ColumnHeaders(column).Width / 1.04166))
            End If
            Pfrm.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as PrintPreview but uses the standard PrintPreviewDialog. A nonzero
    ''' nHwnd is applied through SetParent on the dialog's handle before the dialog is shown
    ''' modally. Exceptions are caught and dropped here as well.
    ''' </summary>
    Public Sub PrintPreview2(Optional ByVal nHwnd As Integer = 0)
        Try
            If CurWS.PrintSettings.fitToPage <> 1 Then
                CurWS.SetColumnsWidth(0, CurWS.MaxContentCol - 1, Function(column) CInt((CurWS.ColumnHeaders(column).Width * 1.04166)))
            End If
            CurWS = ReoGridControl.CurrentWorksheet
            Dim ps As PrintSession = CurWS.CreatePrintSession(True)
            AutoFitPage(False)
            Dim dlg As New PrintPreviewDialog
            dlg.Visible = False
            If nHwnd Then
                SetParent(dlg.Handle.ToInt32(), nHwnd)
            End If
            dlg.Document = ps.PrintDocument
            dlg.SetBounds(200, 200, 1024, 768)
            dlg.PrintPreviewControl.AutoZoom = True
            dlg.WindowState = FormWindowState.Maximized
            dlg.ShowDialog()
            If CurWS.PrintSettings.fitToPage <> 1 Then
                CurWS.SetColumnsWidth(0, CurWS.MaxContentCol - 1, Function(column) CInt(CurWS.ColumnHeaders(column).Width / 1.04166))
            End If
        Catch
        End Try
    End Sub

End Class
