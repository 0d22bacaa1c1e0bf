' Tests the control's file and print paths end to end: saving and reloading xlsx files, file and
' print dialogs, real prints to a PDF printer, and page splitting. Each test gets its own form,
' control and unique temp path, and Dispose deletes the file. PrintedPdf makes sure a PDF queue
' exists, records the output folder, runs the print and polls for a new PDF that pdfinfo and
' pdftotext can read. ShowChecked lets a test inspect a modal dialog: a timer started before the
' blocking call finds the dialog, runs the check and closes it, and any failure is rethrown once
' the call returns.
Imports System.IO
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Print

''' <summary>Files (job 11) and printing (job 12). Prints go to the CUPS PDF printer, whose files land in ~/PDF.</summary>
Public Class FilePrintTests
    Implements IDisposable

    Private ReadOnly oForm As New Form With {.Width = 1000, .Height = 700}
    Private ReadOnly oGrid As New Global.dorraLix.dorraLix With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' The GUID in the name keeps runs from sharing or overwriting one file.
    ''' </summary>
    Private ReadOnly cTemp As String = Path.Combine(Path.GetTempPath(), "dorraLix-" & Guid.NewGuid().ToString("N") & ".xlsx")

    Public Sub New()
        oForm.Controls.Add(oGrid)
        oForm.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oForm.Dispose()
        File.Delete(cTemp)
    End Sub

    Private ReadOnly Property Ws As Worksheet
        Get
            Return oGrid.GetWorkSheet(oGrid.Sheet)
        End Get
    End Property

    ' Rows 1 and 80 of column 1 hold text: 80 rows of 20 pixels make two A4 pages.
    Private Sub FillTwoPages(ByVal cTag As String)
        oGrid.SetCellText(1, 1, "Top " & cTag)
        oGrid.SetCellText(80, 1, "Bottom " & cTag)
    End Sub

    Private Shared Function Run(ByVal cFile As String, ByVal cArgs As String) As String
        Dim oInfo As New ProcessStartInfo(cFile, cArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(oInfo)
            Dim cOut = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            ' A failing command yields Nothing instead of its output; callers read that as no
            ' printer or an unreadable file.
            Return If(p.ExitCode = 0, cOut, Nothing)
        End Using
    End Function

    ' Runs a print and returns the page count and text of the PDF it made.
    Private Shared Function PrintedPdf(ByVal oPrint As Action) As (Pages As Integer, Text As String)
        ' The daemon and a default PDF printer are set up only when lpstat fails or its default
        ' destination does not mention PDF.
        If Run("lpstat", "-d") Is Nothing OrElse Not Run("lpstat", "-d").Contains("PDF") Then
            Run("/usr/sbin/cupsd", "")
            Run("lpadmin", "-p PDF -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd -E")
            Run("lpadmin", "-d PDF")
        End If
        Dim cDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Files that were there before the print are excluded, so only the new PDF is read.
        Dim aOld = If(Directory.Exists(cDir), Directory.GetFiles(cDir), New String() {})
        oPrint()
        ' Polls every 300 ms for up to 90 seconds before giving up.
        Dim dEnd = DateTime.Now.AddSeconds(90)
        Do While DateTime.Now < dEnd
            Threading.Thread.Sleep(300)
            If Not Directory.Exists(cDir) Then Continue Do
            For Each cFile In Directory.GetFiles(cDir, "*.pdf").Except(aOld)
                Dim cInfo = Run("pdfinfo", """" & cFile & """")
                ' A file that pdfinfo cannot read yet is tried again on the next pass.
                If cInfo Is Nothing Then Continue For
                ' The Pages: line gives the count, so "Pages:  2" trims to 2; pdftotext with - as
                ' output writes the text to standard output.
                Dim cPages = cInfo.Split({vbLf}, StringSplitOptions.None).First(Function(l) l.StartsWith("Pages:")).Substring(6).Trim()
                Return (CInt(cPages), Run("pdftotext", """" & cFile & """ -"))
            Next
        Loop
        Throw New TimeoutException("no PDF in " & cDir)
    End Function

    ' Runs oShow; once a dialog of type T is open, a timer calls oCheck with it and closes it.
    Private Shared Sub ShowChecked(Of T As Form)(ByVal oShow As Action, ByVal oCheck As Action(Of T))
        Dim oError As Exception = Nothing, bChecked = False
        ' A Windows Forms timer ticks on this thread inside the dialog's modal loop, which is how
        ' the check runs while oShow is blocked.
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    ' Only a modal form of type T counts, so the test's own form
                                    ' is never picked.
                                    Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Modal)
                                    If f Is Nothing Then Return
                                    ' Stopped first so that no later tick handles the same dialog
                                    ' again.
                                    oTimer.Stop()
                                    Try
                                        oCheck(f)
                                        bChecked = True
                                    Catch ex As Exception
                                        oError = ex
                                    Finally
                                        ' Closing ends the modal loop, so oShow returns.
                                        f.Close()
                                    End Try
                                End Sub
        oTimer.Start()
        oShow()
        oTimer.Dispose()
        ' A failure inside the tick is rethrown here on the test's path; if bChecked is false, no
        ' dialog of type T appeared before oShow returned.
        If oError IsNot Nothing Then Throw oError
        Assert.True(bChecked)
    End Sub

    Private Shared Function AllControls(ByVal f As Form) As List(Of Control)
        Dim aAll As New List(Of Control)
        ' Depth-first walk that lists the form first and then every nested child.
        Dim oAdd As Action(Of Control) = Sub(c)
                                             aAll.Add(c)
                                             For Each x As Control In c.Controls : oAdd(x) : Next
                                         End Sub
        oAdd(f)
        Return aAll
    End Function

    ' Types the file name into a file dialog and presses its Save or Open button.
    Private Shared Sub ChooseFile(ByVal f As Form, ByVal cFile As String)
        Dim aAll = AllControls(f)
        ' The name box is taken to be the first ComboBox whose style allows typing.
        aAll.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = cFile
        aAll.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    Private Shared Function PreviewPages(ByVal oDoc As Printing.PrintDocument) As Integer
        Dim oController As New Printing.PreviewPrintController
        ' A preview controller renders pages in memory, so Print here only counts pages and sends
        ' nothing to a printer.
        oDoc.PrintController = oController
        oDoc.Print()
        Return oController.GetPreviewPageInfo().Length
    End Function

    <Fact>
    Public Sub Job11_SaveFileThenLoadFileKeepsTheWorkbook()
        ' A non-Latin sheet name and cell text check that text survives the file.
        oGrid.SheetName(1) = "Звіт"
        oGrid.SetCellText(1, 1, "Назва")
        oGrid.SetCellData(2, 1) = 12.5
        oGrid.SetCellData(3, 1) = 2
        oGrid.Formula(4, 1) = "A2*A3"
        oGrid.SetFont("Arial", 14, 1, 1, 1, 1, 1)
        oGrid.SetPattern(255, 1, 1, 1, 1)
        oGrid.SetBorder(1, 1, 1, 1, 2, 1, 2, 1)
        ' Format 1 with two decimals makes 12.5 show as 12.50, checked after reloading with either
        ' decimal separator.
        oGrid.SetRangeFormat(2, 1, 2, 1, 1, 2, True)
        oGrid.ColWidth(1) = 150
        oGrid.RowHeight(2) = 40
        oGrid.SetMergeRange(1, 5, 1, 5, 3)
        ' Host row 30 is stored as 0-based break 29.
        oGrid.AddRowPageBreak(30)
        oGrid.SetPrintTitles(1, 1)
        oGrid.TopMargin = 0.5
        Dim oPs As PrintSettings = oGrid.GetPageSetup()
        oPs.Landscape = True
        ' Paper size is in inches, together with its name.
        oPs.PaperName = "A5" : oPs.PaperWidth = 5.83 : oPs.PaperHeight = 8.27
        oPs.fitToPage = 1 : oPs.fitToWidth = 1 : oPs.fitToHeight = 3
        oPs.oddFooter = "&CPage &P"
        oGrid.SetPageSetup(oPs)

        oGrid.SaveFile(cTemp)
        ' A second sheet is added before loading, so the single sheet afterwards shows the load
        ' replaced the whole workbook.
        oGrid.InsertSheet(2)
        oGrid.LoadFile(cTemp)

        Assert.Equal(1, oGrid.NumSheets)
        Assert.Equal("Звіт", oGrid.SheetName(1))
        Assert.Equal("Назва", oGrid.GetCellText(1, 1))
        Assert.Equal(12.5, Ws(1, 0))
        Assert.Equal("A2*A3", oGrid.Formula(4, 1))
        ' The formula text survives and is recalculated: 12.5 * 2 = 25.
        Assert.Equal("25", oGrid.TextRC(4, 1))
        Dim oStyle = Ws.GetCellStyles(0, 0)
        Assert.True(oStyle.Bold)
        Assert.Equal(14.0F, oStyle.FontSize)
        ' Pattern 255 is red in the host's colour order.
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), oStyle.BackColor.ToArgb())
        Assert.Equal(BorderLineStyle.Solid, Ws.GetRangeBorders(New RangePosition(1, 0, 1, 1)).Left.Style)
        Assert.Equal("12.50", Ws.GetCellText(1, 0).Replace(",", "."))
        Assert.Equal(150, oGrid.ColWidth(1))
        Assert.Equal(40, oGrid.RowHeight(2))
        Assert.True(Ws.CreateAndGetCell(4, 0).IsMergedCell)
        ' Host row 5 is merged across columns 1 to 3, so 0-based (4, 2) starts at (4, 0).
        Assert.Equal(New CellPosition(4, 0), Ws.CreateAndGetCell(4, 2).GetMergetStartPos())
        Assert.Contains(29, Ws.RowPageBreaks.ToList())
        ' Print titles 1, 1 become a range of one row and one column at 0-based (0, 0).
        Assert.Equal(New RangePosition(0, 0, 1, 1), Ws.PrintTitles)
        oPs = oGrid.GetPageSetup()
        Assert.Equal(0.5F, oGrid.TopMargin)
        Assert.Equal(0.5F, oPs.Margins._Top)
        Assert.True(oPs.Landscape)
        Assert.Equal("A5", oPs.PaperName)
        Assert.Equal({1, 1, 3}, {oPs.fitToPage, oPs.fitToWidth, oPs.fitToHeight})
        ' The footer comes back without its leading &C section code.
        Assert.Equal("Page &P", oPs.oddFooter)
    End Sub

    <Fact>
    Public Sub Job11_ToolbarSaveAndLoadGoThroughFileDialogs()
        oGrid.ShowGridProp = True
        Dim oButton = Function(cName As String) oGrid.Controls.OfType(Of ToolStrip)().Select(Function(s) s.Items(cName)).First(Function(i) i IsNot Nothing)
        oGrid.SetCellText(1, 1, "toolbar")
        ' The save button opens a modal file dialog; ChooseFile types the temp path and presses
        ' Save.
        ShowChecked(Of Form)(Sub() oButton("saveToolStripButton").PerformClick(), Sub(f) ChooseFile(f, cTemp))
        Assert.True(File.Exists(cTemp))
        oGrid.SetCellText(1, 1, "changed")
        ' Loading through the dialog brings back the saved text over the later change.
        ShowChecked(Of Form)(Sub() oButton("loadToolStripButton").PerformClick(), Sub(f) ChooseFile(f, cTemp))
        Assert.Equal("toolbar", oGrid.GetCellText(1, 1))
    End Sub

    <Fact>
    Public Sub SaveFileForExcelRestoresHeaderFlagsAndPrintSettings()
        FillTwoPages("x")
        oGrid.ShowRowHeading = False
        oGrid.ShowColHeading = False
        oGrid.PrintScale = 80
        ' The True flag changes the header flags and print settings only for the write; the
        ' control's own values must be unchanged afterwards.
        oGrid.SaveFile(cTemp, True)
        Assert.False(oGrid.ShowRowHeading)
        Assert.False(oGrid.ShowColHeading)
        ' The third argument is the precision in decimal places.
        Assert.Equal(80.0F, oGrid.PrintScale, 3)
        oGrid.LoadFile(cTemp)
        ' The file itself carries the headers turned on and the scale.
        Assert.True(oGrid.ShowRowHeading)
        Assert.Equal(80.0F, oGrid.PrintScale, 3)
    End Sub

    <Fact>
    Public Sub LoadFileReadsAWorkbookMadeElsewhere()
        ' ClosedXML writes this workbook, so the loader reads a file the control did not produce.
        Using wb As New ClosedXML.Excel.XLWorkbook()
            Dim x = wb.Worksheets.Add("Data")
            x.Cell(1, 1).Value = "Qty"
            x.Cell(2, 1).Value = 4
            x.Cell(2, 1).Style.NumberFormat.Format = "#,##0.000"
            x.Cell(2, 2).Value = New DateTime(2024, 5, 6)
            ' Built-in number format 14 is the short date, expected in the current culture's "d"
            ' pattern.
            x.Cell(2, 2).Style.NumberFormat.NumberFormatId = 14
            wb.SaveAs(cTemp)
        End Using
        oGrid.LoadFile(cTemp)
        Assert.Equal("Data", oGrid.SheetName(1))
        Assert.Equal("Qty", oGrid.GetCellText(1, 1))
        Assert.Equal("4.000", Ws.GetCellText(1, 0).Replace(",", "."))
        Assert.Equal(New DateTime(2024, 5, 6).ToString("d"), Ws.GetCellText(1, 1))
    End Sub

    <Fact>
    Public Sub Job12_PrintWithoutDialogGivesTwoPagePdfWithTheCellsText()
        FillTwoPages("page")
        ' Print with False prints without a dialog.
        Dim r = PrintedPdf(Sub() oGrid.Print(False))
        Assert.Equal(2, r.Pages)
        Assert.Contains("Top page", r.Text)
        Assert.Contains("Bottom page", r.Text)
        ' The printable range written back after the print still holds the last row.
        Assert.Equal(80, Ws.PrintableRange.Rows)
    End Sub

    <Fact>
    Public Sub ToolbarPrintPrintsThePagesOrTheSelectionChosenInTheDialog()
        FillTwoPages("range")
        oGrid.ShowGridProp = True
        Dim oButton = oGrid.Controls.OfType(Of ToolStrip)().Select(Function(s) s.Items("printToolStripButton")).First(Function(i) i IsNot Nothing)
        ' Builds a dialog check that picks a range radio button by its text without the &
        ' accelerator, fills both boxes of the Print range group, and presses OK.
        Dim oChoose = Function(cRange As String, cFrom As String) Sub(f As Form)
                                                                      Dim aAll = AllControls(f)
                                                                      aAll.OfType(Of RadioButton)().First(Function(b) b.Text.Replace("&", "") = cRange).Checked = True
                                                                      Dim aBoxes = aAll.OfType(Of TextBox)().Where(Function(t) t.Parent.Text = "Print range").ToList()
                                                                      ' From and To get the same page, so only that page
                                                                      ' is printed.
                                                                      If cFrom IsNot Nothing Then aBoxes(0).Text = cFrom : aBoxes(1).Text = cFrom
                                                                      aAll.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                                                  End Sub
        ' ShowChecked runs inside PrintedPdf, so the PDF is awaited after the dialog has closed.
        Dim r = PrintedPdf(Sub() ShowChecked(Of Form)(Sub() oButton.PerformClick(), oChoose("Pages", "2")))
        Assert.Equal(1, r.Pages)
        Assert.Contains("Bottom range", r.Text)
        Assert.DoesNotContain("Top range", r.Text)

        ' Selecting rows 1 to 2 of column 1 limits the print to the top text.
        oGrid.SetSelection(1, 1, 2, 1)
        r = PrintedPdf(Sub() ShowChecked(Of Form)(Sub() oButton.PerformClick(), oChoose("Selection", Nothing)))
        Assert.Equal(1, r.Pages)
        Assert.Contains("Top range", r.Text)
        Assert.DoesNotContain("Bottom range", r.Text)
    End Sub

    <Fact>
    Public Sub PrintAllSheetsPrintsEverySheetWithItsFooter()
        oGrid.SetCellText(1, 1, "First sheet")
        Dim oPs As PrintSettings = oGrid.GetPageSetup()
        ' The footer is set on sheet 1; its &P must become page number 1 in the output.
        oPs.oddFooter = " & Cстор №&P"
        oGrid.SetPageSetup(oPs)
        oGrid.InsertSheet(2)
        oGrid.Sheet = 2
        oGrid.SetCellText(1, 1, "Second sheet")
        ' The second argument True prints every sheet, one page each here.
        Dim r = PrintedPdf(Sub() oGrid.Print(False, True))
        Assert.Equal(2, r.Pages)
        Assert.Contains("First sheet", r.Text)
        Assert.Contains("Second sheet", r.Text)
        Assert.Contains("стор №1", r.Text)
    End Sub

    <Fact>
    Public Sub AutoFitPageFitsOnePageWithAScaleBelowOne()
        ' The search raises the scale until the content overflows the page width, so it is a table of five columns.
        FillTwoPages("fit")
        oGrid.SetCellText(1, 5, "wide")
        ' Before fitting, the 80 rows span two pages.
        Assert.Equal(2, Ws.PrintPageCounts)
        Dim oPs As PrintSettings = oGrid.GetPageSetup()
        oPs.fitToPage = 1 : oPs.fitToWidth = 1 : oPs.fitToHeight = 1
        oGrid.SetPageSetup(oPs)
        ' AutoFitPage looks for a scale that meets the one-page-wide, one-page-tall request, which
        ' lands between 40 and 99 percent.
        oGrid.AutoFitPage()
        Assert.Equal(1, Ws.PrintPageCounts)
        Assert.InRange(oGrid.PrintScale, 40.0F, 99.0F)
    End Sub

    <Fact>
    Public Sub PageSplittingFollowsBreaksTitlesMarginsAndScale()
        FillTwoPages("split")
        ' Host row 11 is a break before 0-based row 10, so pages start at rows 0 and 10 and the
        ' remaining rows need a third page.
        oGrid.AddRowPageBreak(11)
        Dim aPages As New List(Of RangePosition)
        Ws.IteratePrintPages(Function(r)
                                 aPages.Add(r)
                                 Return True
                             End Function)
        Assert.Equal({0, 10}, aPages.Take(2).Select(Function(r) r.Row))
        Assert.Equal(3, aPages.Count)

        ' Title rows take their height off every page after them.
        oGrid.RowHeight(1) = 400
        oGrid.SetPrintTitles(1, 1)
        Assert.Equal(New RangePosition(0, 0, 1, 1), Ws.PrintTitles)
        Assert.Equal(4, Ws.PrintPageCounts)

        Dim nHeight, nWidth As Integer
        oGrid.GetPaperPrintBounds(nHeight, nWidth)
        ' Bounds are A4 in inches minus the margins, at 96 per inch: (11.69 - 2) * 96 = 930.24
        ' becomes 930 and (8.27 - 1.5) * 96 = 649.92 becomes 650, so the default margins total 2
        ' and 1.5 inches.
        Assert.Equal({CInt((11.69 - 2) * 96), CInt((8.27 - 1.5) * 96)}, {nHeight, nWidth})
        oGrid.TopMargin = 2 : oGrid.BottomMargin = 2 : oGrid.LeftMargin = 0.5 : oGrid.RightMargin = 0.5
        oGrid.PrintScale = 50
        oGrid.GetPaperPrintBounds(nHeight, nWidth)
        ' At 50 % the unit doubles to 192 per inch and the new margins total 4 and 1 inches:
        ' (11.69 - 4) * 192 = 1476.48 becomes 1476 and 7.27 * 192 = 1395.84 becomes 1396.
        Assert.Equal({CInt((11.69 - 4) * 192), CInt((8.27 - 1) * 192)}, {nHeight, nWidth})
        Assert.Equal(2.0F, Ws.PrintSettings.Margins._Bottom)

        ' The settings object round-trips, and a copy taken before is put back whole.
        Dim oKeep = oGrid.GetPageSetup()
        oGrid.PrintScale = 100
        oGrid.SetPageSetup(oKeep)
        Assert.Equal(50.0F, oGrid.PrintScale, 3)
    End Sub

    <Fact>
    Public Sub AdjustToFormatA5FillsTheRowAfterTheContent()
        oGrid.SetCellText(5, 1, "last")
        oGrid.AdjustToFormat("A5")
        ' Five rows of 20 pixels plus the height given to 0-based row 5, converted at 0.026458333
        ' cm per pixel (2.54 / 96), must equal 14.87 - 1 to one decimal place.
        Dim nBottom = (5 * 20 + Ws.RowHeaders(5).Height) * 0.026458333
        Assert.Equal(14.87 - 1, nBottom, 1)
    End Sub

    <Fact>
    Public Sub PageSetupDialogOkWritesTheSettingsBackAndSplitsThePages()
        FillTwoPages("dlg")
        ' PageSetupDlg shows the settings dialog modally; the check sets scale, top margin,
        ' landscape, over-then-down order and page numbering, then presses OK.
        ShowChecked(Of Global.dorraLix.PrintSettingDialog)(
            AddressOf oGrid.PageSetupDlg,
            Sub(f)
                Dim c = Function(cName As String) f.Controls.Find(cName, True)(0)
                CType(c("numScale"), NumericUpDown).Value = 50
                CType(c("MarginTop"), NumericUpDown).Value = 30
                CType(c("btnLandScape"), RadioButton).Checked = True
                CType(c("rdoOverThenDown"), RadioButton).Checked = True
                CType(c("chkPageNumbering"), CheckBox).Checked = True
                CType(c("btnOK"), Button).PerformClick()
            End Sub)
        Dim oPs = Ws.PrintSettings
        Assert.Equal(0.5F, oPs.PageScaling)
        ' The dialog margin is given in millimetres and stored in inches: 30 / 25.4.
        Assert.Equal(30 / 25.4, oPs.Margins.Top, 3)
        Assert.True(oPs.Landscape)
        Assert.Equal(PrintPageOrder.OverThenDown, oPs.PageOrder)
        ' Turning on page numbering writes this footer text.
        Assert.Equal(" & Cстор №&P", oPs.oddFooter)
        Assert.True(Ws.HasSettings(WorksheetSettings.View_ShowPageBreaks))
        ' Landscape A4 less 30 and 25 mm at 50 % holds 58 rows of 20 pixels.
        Assert.Equal({0, 58, 80}, Ws.RowPageBreaks.ToArray())
    End Sub

    <Fact>
    Public Sub PreviewsShowThePages()
        FillTwoPages("preview")
        ShowChecked(Of Global.dorraLix.PrintPreviewDlg)(Sub() oGrid.PrintPreview(),
            Sub(f) Assert.Equal({2, 2}, {CInt(f.PageUpDown.Maximum), PreviewPages(f.PrintPreviewControl.Document)}))
        ShowChecked(Of PrintPreviewDialog)(Sub() oGrid.PrintPreview2(), Sub(f) Assert.Equal(2, PreviewPages(f.Document)))
    End Sub
    <Fact>
    Public Sub PreviewOnTheWorkerShowsThePages()
        FillTwoPages("bg")
        oGrid.PrintPreviewBG()
        Dim dEnd = DateTime.Now.AddSeconds(60)
        Dim f As PrintPreviewDialog = Nothing
        ' Pumps messages and polls every 100 ms, for up to 60 seconds, until a preview dialog is
        ' open.
        Do While f Is Nothing And DateTime.Now < dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(100)
            f = Application.OpenForms.OfType(Of PrintPreviewDialog)().FirstOrDefault()
        Loop
        Assert.NotNull(f)
        ' Invoke runs the page count and the Close call on the thread that owns the dialog.
        Dim nPages = CInt(f.Invoke(Function() PreviewPages(f.Document)))
        f.Invoke(Sub() f.Close())
        ' The worker reports its end to this thread, which must pump messages until then.
        Dim oWorker As ComponentModel.BackgroundWorker = GetType(Global.dorraLix.dorraLix).GetField("_backgroundWorker1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oGrid)
        Do While oWorker.IsBusy
            Application.DoEvents()
        Loop
        Assert.Equal(2, nPages)
    End Sub
End Class
