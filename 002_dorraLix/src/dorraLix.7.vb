' Manages the spreadsheet user control's ReoGrid worksheet. It scales each sheet's print settings
' to fit a requested number of pages, forwards worksheet and keyboard events to EventObj, and
' drives the formatting toolbar and the row and column context menus. CurWS is the shared current
' worksheet, and every Handles CurWS handler follows it, so it is re-bound whenever the workbook's
' current sheet changes. Editing commands go through ReoGridControl.DoAction, so they reach the
' undo stack and raise ActionPerformed, which marks the control Modified and refreshes the toolbar
' from the selection. Mouse-up keeps _aSelection, a list of ranges with their original back
' colors, so Ctrl multi-selections can be painted sky blue and later restored.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports unvell.ReoGrid.Interaction
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Actions
Imports unvell.ReoGrid.Print
Imports unvell.Common
Imports unvell.Common.Win32Lib.Win32
Imports unvell.ReoGrid.DataFormat
Imports unvell.ReoGrid.CellTypes
Imports unvell.ReoGrid.Views
Imports unvell.ReoGrid.Formula
Imports unvell.ReoGrid.Graphics
Imports unvell.ReoGrid.IO.OpenXML
Imports unvell.ReoGrid.IO.OpenXML.Schema
Imports System.ComponentModel
Imports Ionic.Zip

Partial Public Class dorraLix
    Inherits UserControl

    ''' <summary>
    ''' Searches for the largest PageScaling at which the sheet's automatic page breaks stay within
    ''' fitToWidth pages across and fitToHeight pages down. It works on the current sheet, or on
    ''' every sheet when bAllWS is True. Only sheets with fitToPage = 1 are changed, and the result
    ''' is left in PrintSettings.PageScaling.
    ''' </summary>
    Function AutoFitPage(Optional bAllWS = False)
        ' Refreshed here because the non-all-sheets path works on CurWS.
        CurWS = ReoGridControl.CurrentWorksheet

        ' Upper loop bound: the last sheet index in all-sheets mode, otherwise 0, so the loop runs
        ' once on CurWS.
        Dim iWS As Integer = IIf(bAllWS, ReoGridControl.Worksheets.Count - 1, 0)
        For i = 0 To iWS
            Dim bLockResize = False
            Dim iFitPageChange = False
            Dim ws As Worksheet = IIf(bAllWS, ReoGridControl.Worksheets(i), CurWS)
            Dim n = ws.PrintSettings.PageScaling
            ' The original centering flags are kept so they can be put back after the search.
            Dim a1 = ws.PrintSettings.CenterHorizontally
            Dim a2 = ws.PrintSettings.CenterVertically

            If ws.PrintSettings.fitToPage = 1 Then
                'установлены настройки fitToPage в ручном режиме

                ws.PrintSettings.CenterHorizontally = False
                ' Centering is switched off while probing scales and restored after both searches.
                ws.PrintSettings.CenterVertically = False
                ' Margins are rebuilt as a new PageMargins object from the current margin fields
                ' before the page breaks are recomputed.
                ws.PrintSettings.Margins = New PageMargins(ws.PrintSettings.Margins._Top, ws.PrintSettings.Margins._Bottom, ws.PrintSettings.Margins._Left, ws.PrintSettings.Margins._Right)

                ' The search starts from 100% with all page breaks cleared, so each AutoSplitPage
                ' computes breaks only from the current scale.
                ws.PrintSettings.PageScaling = 1
                ws.ClearAllPageBreaks()

                ' A fitToWidth of 0 is treated as one page wide, so the width search below always
                ' runs.
                ws.PrintSettings.fitToWidth = IIf(CBool(ws.PrintSettings.fitToWidth = 0), 1, ws.PrintSettings.fitToWidth)

                Dim iWidth = ws.PrintSettings.fitToWidth

                If CBool(ws.PrintSettings.fitToWidth <> 0 Or ws.PrintSettings.fitToHeight <> 0) Then
                    ' The search starts by probing 50%, one 0.5 step below the starting scale.
                    Dim iParimaryStep = -0.5
                    Dim iAbs = 0
                    ' Grows the scale by 0.5 while the width fits, then bisects once it
                    ' overshoots. Example from 1.0: 0.5 fits, step +0.5 gives 1.0, which fits,
                    ' then 1.5 is too wide. The step becomes -0.25 and the search locks, giving
                    ' 1.25; if that fits, the step becomes +0.12. Steps are halved and rounded to
                    ' two decimals, never below 0.01.
                    Do
                        ws.PrintSettings.PageScaling = Math.Round(ws.PrintSettings.PageScaling + iParimaryStep, 2)

                        ws.AutoSplitPage()

                        ' The column break count minus one is compared against the allowed number
                        ' of pages across.
                        If ws.ColumnPageBreaks.LongCount - 1 > iWidth Then
                            iParimaryStep = Math.Max(0.01, Math.Round(Math.Abs(iParimaryStep) / 2, 2)) * -1
                            bLockResize = True
                        Else
                            ' After the first overshoot, iAbs counts fitting probes, so the loop
                            ' ends on the seventh fitting scale after locking.
                            If iAbs > 5 Then Exit Do
                            ' Before any overshoot, the step stays +0.5 (upward growth). After
                            ' locking, it is halved and turned positive so the scale creeps back
                            ' up toward the limit.
                            iParimaryStep = IIf(bLockResize, Math.Max(0.01, Math.Round(Math.Abs(iParimaryStep) / 2, 2)), Math.Abs(iParimaryStep))
                            If bLockResize Then iAbs = iAbs + 1
                        End If
                    Loop

                    ' 0.02 is subtracted from the last fitting scale as a small safety margin, so
                    ' a final scale of 1.27 becomes 1.25.
                    ws.PrintSettings.PageScaling = Math.Round(ws.PrintSettings.PageScaling, 2) - 0.02
                    iFitPageChange = True
                End If

                ' fitToHeight 0 means one page tall whenever a width target is set. A non-zero
                ' fitToHeight is used as given.
                Dim iHeight As Integer = IIf(CBool(iWidth <> 0 And ws.PrintSettings.fitToHeight = 0), 1, ws.PrintSettings.fitToHeight)
                If iHeight <> 0 Then
                    ' The height search only runs when the scale chosen for width still yields too
                    ' many pages down, so height can only shrink the scale further.
                    If ws.RowPageBreaks.LongCount - 1 > iHeight Then
                        ' tmp is the width-fitted scale, used as a ceiling. tmp2 starts at minus
                        ' half of it, so 0.8 first probes 0.4.
                        Dim tmp = ws.PrintSettings.PageScaling
                        Dim tmp2 = ws.PrintSettings.PageScaling / 2 * -1

                        Dim iAbs = 0
                        Do
                            ' If the next upward step would pass the width-fitted scale, the step
                            ' is halved downward until it no longer would. Example: 0.6 plus 0.2
                            ' equals 0.8, which is not above 0.8, so no cap applies.
                            If ws.PrintSettings.PageScaling + tmp2 > tmp Then
                                Do While ws.PrintSettings.PageScaling + tmp2 > tmp
                                    tmp2 = Math.Max(0.01, Math.Round(Math.Abs(tmp2) / 2, 2)) * -1
                                    ws.PrintSettings.PageScaling = Math.Round(ws.PrintSettings.PageScaling + tmp2, 2)
                                Loop
                                ' The capped scale is already applied, so a zero step makes the
                                ' next line a plain re-split at that scale.
                                tmp2 = 0
                            End If
                            ws.PrintSettings.PageScaling = Math.Round(ws.PrintSettings.PageScaling + tmp2, 2)

                            ws.AutoSplitPage()

                            ' Too tall: halve the step and keep it negative. Fits: halve the step
                            ' and make it positive, counting the probe.
                            If ws.RowPageBreaks.LongCount - 1 > iHeight Then
                                tmp2 = Math.Max(0.01, Math.Round(Math.Abs(tmp2) / 2, 2)) * -1
                            Else
                                ' Unlike the width search, every fitting probe counts here, so the
                                ' loop exits on the seventh fitting scale.
                                If iAbs > 5 Then Exit Do
                                tmp2 = Math.Max(0.01, Math.Round(Math.Abs(tmp2) / 2, 2))
                                iAbs = iAbs + 1
                            End If
                        Loop

                        ' The same 0.02 safety margin is taken off the height-fitted scale.
                        ws.PrintSettings.PageScaling = Math.Round(ws.PrintSettings.PageScaling, 2) - 0.02
                        iFitPageChange = True
                    End If
                End If

                ' The saved centering flags go back on the sheet.
                ws.PrintSettings.CenterHorizontally = a1
                ws.PrintSettings.CenterVertically = a2

            End If
            ' Page breaks are recomputed once more when the scale changed and centering is on, so
            ' the breaks are built with centering restored.
            If iFitPageChange And (a1 Or a2) Then
                ws.AutoSplitPage()
            End If

        Next i

        ' The function returns 0 whether or not any sheet was changed.
        Return 0
    End Function

    ''' <summary>
    ''' ReoGrid row indexes are zero-based, and the host receives them plus one.
    ''' </summary>
    Private Sub CurWS_RowsHeightChanged(ByVal sender As Object, ByVal e As unvell.ReoGrid.Events.RowsHeightChangedEventArgs) Handles CurWS.RowsHeightChanged
        EventObj.OnRowsHeightChanged(e.Index + 1, e.Count)
    End Sub

    Private Sub CurWs_AfterCellEdit(ByVal sender As Object, ByVal e As unvell.ReoGrid.Events.CellAfterEditEventArgs) Handles CurWS.AfterCellEdit
        ' Row, column and new value are passed 1-based. The value is turned into text with
        ' ToString.
        EventObj.OnAfterCellEdit(e.Cell.Row + 1, e.Cell.Column + 1, e.NewData.ToString)
    End Sub

    Private Sub CurWS_ColumnsWidthChanged(sender As Object, e As unvell.ReoGrid.Events.ColumnsWidthChangedEventArgs) Handles CurWS.ColumnsWidthChanged
        ' Only the first changed column index is forwarded, 1-based, with no count.
        EventObj.OnColumnsWidthChanged(e.Index + 1)
    End Sub

    Private Sub CurWS_AutoFitedColumnWidth(sender As Object, e As unvell.ReoGrid.Events.WorksheetColumnsEventArgs) Handles CurWS.AutoFitedColumnWidth
        EventObj.OnAutoFitedColumnWidth(e.Index + 1)
    End Sub

    Private Sub CurWS_CellEditCharInputed(sender As Object, e As unvell.ReoGrid.Events.CellEditCharInputEventArgs) Handles CurWS.CellEditCharInputed
        ' Typed characters during cell editing go through the same helper as KeyPress, with False
        ' as the second argument.
        ConvertAsciiToUtf(e.InputChar, False)
    End Sub

    Private Sub ReoGridControl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ReoGridControl.KeyPress
        ' The character code is read as a 16-bit value.
        Dim ascii As Int16 = Convert.ToInt16(e.KeyChar)
        ' Codes above 1071 + 36 are re-read with Asc, which gives the code in the current ANSI
        ' code page. Lower codes go through ConvertAsciiToUtf with True.
        If ascii > 1071 + 36 Then
            ascii = Asc(e.KeyChar)
        Else
            ConvertAsciiToUtf(ascii, True)
        End If
        Dim nShift = 0
        ' The host receives 2 as the shift flag when Ctrl is held, otherwise 0.
        If Toolkit.IsKeyDown(VKey.VK_CONTROL) Then nShift = 2
        EventObj.OnKeyPress(ascii, nShift)
    End Sub

    ''' <summary>
    ''' Reset to False before each forwarded key-down. If it is True once EventObj.OnKeyDown
    ''' returns, the grid's default handling of that key is cancelled.
    ''' </summary>
    Public Property NoDefault As Boolean

    Private Sub CurWS_BeforeCellKeyDown(ByVal sender As Object, ByVal e As unvell.ReoGrid.Events.BeforeCellKeyDownEventArgs) Handles CurWS.BeforeCellKeyDown
        ' These are the keys that are never forwarded. The last entry is the combined Control and
        ' ControlKey value, checked as one code.
        Dim aKeys(5) As KeyCode
        NoDefault = False
        aKeys(0) = KeyCode.NumLock
        aKeys(1) = KeyCode.Control
        aKeys(2) = KeyCode.PrintScreen
        aKeys(3) = KeyCode.Scroll
        aKeys(4) = KeyCode.ControlKey
        aKeys(5) = KeyCode.Control Or KeyCode.ControlKey

        ' Only exact matches are filtered out. Any other key, including a combination with another
        ' modifier, goes to the host.
        If Not aKeys.Contains(e.KeyCode) Then
            EventObj.OnKeyDown(e.KeyCode)
            If NoDefault Then e.IsCancelled = True
        End If
    End Sub

    Private Sub ReoGridControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ReoGridControl.KeyDown
    End Sub

    Private Sub ReoGridControl_WorkSheetScrolled(ByVal sender As Object, ByVal e As unvell.ReoGrid.Events.WorksheetScrolledEventArgs) Handles ReoGridControl.WorksheetScrolled
        ' Scroll offsets are passed unchanged from the event.
        EventObj.OnWorkSheetScrolled(e.OffsetX, e.OffsetY)
    End Sub

    Private Sub CurWS_CellMouseDown(ByVal sender As Object, ByVal e As unvell.ReoGrid.Events.CellMouseEventArgs) Handles CurWS.CellMouseDown
        ' CreateAndGetCell makes sure a cell object exists at the clicked position, so Row and
        ' Column can be read even for an empty cell. These indexes are passed zero-based, unlike
        ' the edit and size handlers.
        Dim c = CurWS.CreateAndGetCell(e.CellPosition)

        EventObj.OnCellMouseDown(c.Row, c.Column)
        Cursor.Show()
    End Sub

    Private Sub CurWS_DrawCell(ByVal sender As Object, ByVal e As unvell.ReoGrid.Events.DrawCellEventArgs) Handles CurWS.DrawCell
        ' The drawn cell range is forwarded with ReoGrid's own indexes, without adding one.
        EventObj.OnDrawcell(e.StartRow, e.StartCol, e.EndRow, e.EndCol)
    End Sub

    Private Sub CurWS_ControlSourceChanged() Handles CurWS.ControlSourceChanged
        EventObj.OnControlSourceChanged()
    End Sub

    Private Sub CurWS_CellMouseUp(ByVal sender As Object, ByVal e As unvell.ReoGrid.Events.CellMouseEventArgs) Handles CurWS.CellMouseUp
        ' Keeps the sky-blue multi-selection highlight. A plain click restores every recorded
        ' range to its saved back color. A Ctrl click paints all recorded ranges sky blue and adds
        ' a slot. Either way, the new selection is then recorded with its current back color.
        Dim c = CurWS.CreateAndGetCell(e.CellPosition)

        Dim iNumLine As Integer
        Dim CellStyle As New WorksheetRangeStyle()
        CellStyle.Flag = PlainStyleFlag.BackColor

        ' Without Ctrl, the previous multi-selection is dropped.
        If Not Toolkit.IsKeyDown(VKey.VK_CONTROL) Then
            For I = 0 To _aSelection.Length - 1
                If Not IsNothing(_aSelection(I)) Then
                    ' Only ranges still painted sky blue get their saved color back, so ranges the
                    ' user recolored since are left alone.
                    If CurWS.GetRangeStyles(_aSelection(I).Selection).BackColor = Color.SkyBlue Then
                        CellStyle.BackColor = _aSelection(I).BackColor
                        CurWS.SetRangeStyles(_aSelection(I).Selection, CellStyle)

                    End If
                End If
            Next
            iNumLine = 0
            ' _aSelection shrinks to one slot, which the new selection fills below.
            Array.Resize(_aSelection, iNumLine + 1)
        Else
            CellStyle.Flag = PlainStyleFlag.BackColor
            CellStyle.BackColor = Color.SkyBlue
            ' With Ctrl held, every recorded range, including the previous single selection, is
            ' painted sky blue.
            For I = _aSelection.Length - 1 To 0 Step -1
                If Not IsNothing(_aSelection(I)) Then
                    CurWS.SetRangeStyles(_aSelection(I).Selection, CellStyle)
                End If
            Next
            ' The last slot is reused when it is empty; otherwise one slot is appended. For
            ' example, a length of 2 with slot 1 filled grows to 3, and the new entry goes to
            ' index 2.
            iNumLine = _aSelection.Length - 1
            If Not IsNothing(_aSelection(iNumLine)) Then iNumLine = iNumLine + 1
            Array.Resize(_aSelection, iNumLine + 1)
        End If
        ' The back color is read before this range is ever painted, so it holds the color to
        ' restore later.
        Dim rTmp = CurWS.SelectionRange
        _aSelection(iNumLine) = New ListSelection(rTmp, CurWS.GetRangeStyles(rTmp).BackColor)

        ' The button is sent as 1 for the left button and 2 for any other.
        EventObj.OnCellMouseUp(c.Row, c.Column, IIf(e.Buttons.ToString = "Left", 1, 2))
    End Sub

    Private Sub ReoGridControl_Click(sender As Object, e As EventArgs)
        CurWS = ReoGridControl.CurrentWorksheet
    End Sub

    Public Sub dorraLix_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        _Resize()
    End Sub

    ''' <summary>
    ''' Stacks the controls top to bottom: the toolbars (when shown), then the oCellValue bar, then
    ''' the grid, which takes the remaining height and the full width.
    ''' </summary>
    Private Sub _Resize()
        ' The value bar takes its height plus 2 pixels when visible, and no space when hidden.
        Dim iTopPanel As Integer = IIf(oCellValue.Visible, oCellValue.Height + 2, 0)
        If toolGridProp.Visible Then
            oCellValue.Top = toolGridProp.Height() + fontToolStrip.Height
            ReoGridControl.Top = toolGridProp.Height + fontToolStrip.Height + iTopPanel
        Else
            oCellValue.Top = 0
            ReoGridControl.Top = iTopPanel
        End If
        ' Top must be set first, because the grid height is the control height minus that offset.
        ReoGridControl.Height = Me.Height - ReoGridControl.Top
        ReoGridControl.Left = 0
        ReoGridControl.Width = Me.Width

        oCellValue.Width = Me.Width

    End Sub

    Private Sub ReoGridControl_SelectionRangeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurWS.SelectionRangeChanged
        ' isUIUpdating stays True while the toolbars are refreshed and the host is told of the new
        ' selection, and is reset afterwards.
        isUIUpdating = True
        If ShowGridProp = True Then
            UpdateMenuAndToolStrips()
        End If
        EventObj.OnSelChange()
        isUIUpdating = False
    End Sub

    Private Sub ReoGridControl_CurrentWorksheetChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReoGridControl.CurrentWorksheetChanged
        ' CurWS is a WithEvents field, so assigning it moves all Handles CurWS handlers to the
        ' newly active sheet.
        CurWS = ReoGridControl.CurrentWorksheet
        ' On a sheet's first activation, the view scrolls to its focus position.
        If CurWS.FirstActivate Then CurWS.ScrollToCell(CurWS.FocusPos)
    End Sub

    ''' <summary>
    ''' Reads the grid's visibility, and on set shows or hides both the grid and the whole user
    ''' control.
    ''' </summary>
    Public Property sfVisible() As Boolean
        Get
            Return ReoGridControl.Visible
        End Get
        Set(ByVal value As Boolean)
            ReoGridControl.Visible = value
            Me.Visible = value
        End Set
    End Property

    Private Sub NameSecRow_Click(sender As Object, e As EventArgs) Handles NameSecRow.Click
        ' Asks for one section name, pre-filled with the first selected row header's text, and
        ' writes it to every selected row header.
        Dim iFrom = CurWS.SelectionRange.Row
        Dim iCount = CurWS.SelectionRange.Rows
        Dim cText = CurWS.RowHeaders.Item(iFrom).Text
        ' InputBox returns an empty string on Cancel, so Cancel clears the headers the same way an
        ' empty entry does.
        cText = InputBox("Назва секції", , cText)
        For I = iFrom To iFrom + iCount - 1
            ' An empty name is stored as Nothing rather than as an empty string.
            CurWS.RowHeaders.Item(I).Text = IIf(String.IsNullOrEmpty(cText), Nothing, cText)
        Next
        Modified = True
    End Sub

    Private Sub DelRow_Click(sender As Object, e As EventArgs) Handles DelRow.Click
        If CurWS.SelectionRange.Rows >= 1 Then
            ' Going through DoAction makes the removal undoable and raises ActionPerformed, which
            ' sets Modified.
            ReoGridControl.DoAction(New RemoveRowsAction(CurWS.SelectionRange.Row, CurWS.SelectionRange.Rows))
        End If
    End Sub

    Private Sub AddRow_Click(sender As Object, e As EventArgs) Handles AddRow.Click
        If CurWS.SelectionRange.Rows >= 1 Then
            ' Inserts as many rows as are selected, at the selection's first row, pushing the
            ' selection down.
            ReoGridControl.DoAction(New InsertRowsAction(CurWS.SelectionRange.Row, CurWS.SelectionRange.Rows))
        End If
    End Sub

    Private Sub rowContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles rowContextMenuStrip.Opening
        ' Section naming for rows is offered only while the formatting toolbar mode (ShowGridProp)
        ' is on.
        NameSecRow.Enabled = ShowGridProp
    End Sub
    Private Sub NameSecCol_Click(sender As Object, e As EventArgs) Handles NameSecCol.Click
        Dim iFrom = CurWS.SelectionRange.Col
        Dim iCount = CurWS.SelectionRange.Cols
        Dim cText = CurWS.ColumnHeaders.Item(iFrom).Text
        ' Same naming flow as for rows, applied to the selected column headers.
        cText = InputBox("Назва секції", , cText)
        For I = iFrom To iFrom + iCount - 1
            CurWS.ColumnHeaders.Item(I).Text = IIf(String.IsNullOrEmpty(cText), Nothing, cText)
        Next
        Modified = True
    End Sub

    Private Sub DelCol_Click(sender As Object, e As EventArgs) Handles DelCol.Click
        If CurWS.SelectionRange.Cols >= 1 Then
            ReoGridControl.DoAction(New RemoveColumnsAction(CurWS.SelectionRange.Col, CurWS.SelectionRange.Cols))
        End If
    End Sub

    Private Sub AddCol_Click(sender As Object, e As EventArgs) Handles AddCol.Click
        If CurWS.SelectionRange.Cols >= 1 Then
            ReoGridControl.DoAction(New InsertColumnsAction(CurWS.SelectionRange.Col, CurWS.SelectionRange.Cols))
        End If
    End Sub

    Private Sub colContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles colContextMenuStrip.Opening
        NameSecCol.Enabled = ShowGridProp
        ' Clearing the filter is enabled only when a column filter object exists.
        ClearFilterToolStripMenuItem.Enabled = columnFilter IsNot Nothing
    End Sub

    ''' <summary>
    ''' Syncs toolbar controls with the style and data format of the selection's top-left cell. It
    ''' does nothing while the toolbar is hidden.
    ''' </summary>
    Private Sub UpdateMenuAndToolStrips()
        If Not toolGridProp.Visible Then Return
        With CurWS
            Dim cellData As Object = Nothing
            ' The format flag is returned, and cellData receives that cell's format arguments.
            Dim fmt = .GetCellDataFormat(.SelectionRange.StartPos, cellData)
            Dim sty = .GetCellStyles(.SelectionRange.StartPos)

            Select Case fmt
                Case CellDataFormatFlag.Number
                    formatCellStripDropDownButton.Text = "Number"
                    ' With Option Strict Off, DecimalPlaces and HideZero are read late-bound from
                    ' the Number format arguments.
                    DecimalPlaces.Value = cellData.DecimalPlaces
                    cbHideZero.Checked = cellData.HideZero

                Case CellDataFormatFlag.DateTime
                    formatCellStripDropDownButton.Text = "Date"

                Case CellDataFormatFlag.General
                    formatCellStripDropDownButton.Text = "General"
                Case CellDataFormatFlag.Text
                    formatCellStripDropDownButton.Text = "Text"
            End Select

            ' Undo and redo buttons follow the control's action stacks, which every DoAction call
            ' feeds.
            undoToolStripButton.Enabled = ReoGridControl.CanUndo()
            redoToolStripButton.Enabled = ReoGridControl.CanRedo()

            If sty IsNot Nothing Then
                fontNameToolStripComboBox.Text = sty.FontName ' font name
                fontSizeToolStripComboBox.Text = sty.FontSize.ToString() ' font size
                rotateToolStrip.Text = sty.RotateAngle

                boldToolStripButton.Checked = sty.Bold ' bold
                italicToolStripButton.Checked = sty.Italic ' italic
                strikethroughToolStripButton.Checked = sty.Strikethrough ' strikethrough
                underlineToolStripButton.Checked = sty.Underline ' underline

                textAlignLeftToolStripButton.Checked = sty.HAlign = ReoGridHorAlign.Left ' align left
                textAlignCenterToolStripButton.Checked = sty.HAlign = ReoGridHorAlign.Center ' align center
                textAlignRightToolStripButton.Checked = sty.HAlign = ReoGridHorAlign.Right ' align right
                distributedIndentToolStripButton.Checked = sty.HAlign = ReoGridHorAlign.DistributedIndent ' distributed indent
                textAlignTopToolStripButton.Checked = sty.VAlign = ReoGridVerAlign.Top ' align top
                textAlignMiddleToolStripButton.Checked = sty.VAlign = ReoGridVerAlign.Middle ' align middle
                textAlignBottomToolStripButton.Checked = sty.VAlign = ReoGridVerAlign.Bottom ' align bottom

                ' Any wrap mode other than NoWrap shows the wrap button as pressed.
                textWrapToolStripButton.Checked = sty.TextWrapMode <> TextWrapMode.NoWrap ' text wrap

                patternToolStripButton.BackColor = sty.BackColor

                .GetRangeBorders(.SelectionRange, BorderPositions.All, True)
            End If

        End With
    End Sub

    Private Sub allSolidToolStripSplitButton_ButtonClick(sender As Object, e As EventArgs) Handles allSolidToolStripSplitButton.ButtonClick
        SetSelectionBorder(BorderPositions.All, BorderLineStyle.Solid)
    End Sub

    Private Sub solidOutlineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles solidOutlineToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Outside, BorderLineStyle.Solid)
    End Sub

    Private Sub insideSolidToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles insideSolidToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.InsideAll, BorderLineStyle.Solid)
    End Sub

    ''' <summary>
    ''' Applies a black border of the given line style to the chosen edges of the current selection
    ''' through an undoable action, then refreshes the toolbar. Most border buttons and menu items
    ''' below call this with a different edge set and style.
    ''' </summary>
    Private Sub SetSelectionBorder(ByVal borderPos As BorderPositions, style As BorderLineStyle)
        ReoGridControl.DoAction(New SetRangeBorderAction(ReoGridControl.CurrentWorksheet.SelectionRange, borderPos, New RangeBorderStyle(SolidColor.Black, style)))
        UpdateMenuAndToolStrips()
    End Sub

    Private Sub boldOutlineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles boldOutlineToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Outside, BorderLineStyle.BoldSolid)
    End Sub

    Private Sub dottedOutlineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles dottedOutlineToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Outside, BorderLineStyle.Dotted)
    End Sub

    Private Sub dashedOutlineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles dashedOutlineToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Outside, BorderLineStyle.Dashed)
    End Sub

    Private Sub insideBoldToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles insideBoldToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.InsideAll, BorderLineStyle.BoldSolid)
    End Sub

    Private Sub insideDottedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles insideDottedToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.InsideAll, BorderLineStyle.Dotted)
    End Sub

    Private Sub insideDashedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles insideDashedToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.InsideAll, BorderLineStyle.Dashed)
    End Sub

    Private Sub allSolidToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles allSolidToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.All, BorderLineStyle.Solid)
    End Sub

    Private Sub insideSolidToolStripSplitButton_ButtonClick(sender As Object, e As EventArgs) Handles insideSolidToolStripSplitButton.ButtonClick
        SetSelectionBorder(BorderPositions.InsideAll, BorderLineStyle.Solid)
    End Sub

    Private Sub outlineSolidToolStripButton_ButtonClick(sender As Object, e As EventArgs) Handles outlineSolidToolStripButton.ButtonClick
        SetSelectionBorder(BorderPositions.Outside, BorderLineStyle.Solid)
    End Sub

    Private Sub allDottedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles allDottedToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.All, BorderLineStyle.Dotted)
    End Sub

    Private Sub allDashedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles allDashedToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.All, BorderLineStyle.Dashed)
    End Sub

    Private Sub clearBordersToolStripButton_Click(sender As Object, e As EventArgs) Handles clearBordersToolStripButton.Click
        ' Clearing uses a transparent None style on all edges instead of SetSelectionBorder, since
        ' that helper always draws black.
        ReoGridControl.DoAction(New SetRangeBorderAction(ReoGridControl.CurrentWorksheet.SelectionRange, BorderPositions.All, New RangeBorderStyle(SolidColor.Transparent, BorderLineStyle.None)))
    End Sub

    Private Sub topBottomSolidToolStripSplitButton_ButtonClick(sender As Object, e As EventArgs) Handles topBottomSolidToolStripSplitButton.ButtonClick
        SetSelectionBorder(BorderPositions.TopBottom, BorderLineStyle.Solid)
    End Sub

    Private Sub topBottomBoldToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles topBottomBoldToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.TopBottom, BorderLineStyle.BoldSolid)
    End Sub

    Private Sub topBottomDotToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles topBottomDotToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.TopBottom, BorderLineStyle.Dotted)
    End Sub

    Private Sub topBottomDashToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles topBottomDashToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.TopBottom, BorderLineStyle.Dashed)
    End Sub

    Private Sub leftRightSolidToolStripSplitButton_ButtonClick(sender As Object, e As EventArgs) Handles leftRightSolidToolStripSplitButton.ButtonClick
        SetSelectionBorder(BorderPositions.LeftRight, BorderLineStyle.Solid)
    End Sub

    Private Sub leftRightSolidToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles leftRightSolidToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.LeftRight, BorderLineStyle.Solid)
    End Sub

    Private Sub leftRightBoldToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles leftRightBoldToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.LeftRight, BorderLineStyle.BoldSolid)
    End Sub

    Private Sub leftRightDotToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles leftRightDotToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.LeftRight, BorderLineStyle.Dotted)
    End Sub

    Private Sub leftRightDashToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles leftRightDashToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.LeftRight, BorderLineStyle.Dashed)
    End Sub

    Private Sub topSolidToolStripButton_ButtonClick(sender As Object, e As EventArgs) Handles topSolidToolStripButton.ButtonClick
        SetSelectionBorder(BorderPositions.Top, BorderLineStyle.Solid)
    End Sub

    Private Sub topSolidToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles topSolidToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Top, BorderLineStyle.Solid)
    End Sub

    Private Sub topBlodToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles topBlodToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Top, BorderLineStyle.BoldSolid)
    End Sub

    Private Sub topDotToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles topDotToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Top, BorderLineStyle.Dotted)
    End Sub

    Private Sub topDashToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles topDashToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Top, BorderLineStyle.Dashed)
    End Sub

    Private Sub cellMergeToolStripButton_Click(sender As Object, e As EventArgs) Handles cellMergeToolStripButton.Click
        ' Merging and unmerging act on the whole current selection through undoable actions.
        ReoGridControl.DoAction(New MergeRangeAction(ReoGridControl.CurrentWorksheet.SelectionRange))
    End Sub

    Private Sub unmergeRangeToolStripButton_Click(sender As Object, e As EventArgs) Handles unmergeRangeToolStripButton.Click
        ReoGridControl.DoAction(New UnmergeRangeAction(ReoGridControl.CurrentWorksheet.SelectionRange))
    End Sub

    ''' <summary>
    ''' Fires after every DoAction, so each editing command marks the document modified and re-syncs
    ''' the toolbar.
    ''' </summary>
    Private Sub ReoGridControl_ActionPerformed(ByVal sender As System.Object, ByVal e As unvell.ReoGrid.Events.WorkbookActionEventArgs) Handles ReoGridControl.ActionPerformed
        Modified = True
        UpdateMenuAndToolStrips()
    End Sub

    Private Sub bottomToolStripButton_ButtonClick(sender As Object, e As EventArgs) Handles bottomToolStripButton.ButtonClick
        SetSelectionBorder(BorderPositions.Bottom, BorderLineStyle.Solid)
    End Sub

    Private Sub bottomSolidToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles bottomSolidToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Bottom, BorderLineStyle.Solid)
    End Sub

    Private Sub bottomDotToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles bottomDotToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Bottom, BorderLineStyle.Dotted)
    End Sub

    Private Sub bottomDashToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles bottomDashToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Bottom, BorderLineStyle.Dashed)
    End Sub

    Private Sub printSetToolStripButton_Click(sender As Object, e As EventArgs) Handles printSetToolStripButton.Click
        ' The toolbar print-settings button opens the page setup dialog.
        PageSetupDlg()
    End Sub

    Private Sub leftSolidToolStripButton_ButtonClick(sender As Object, e As EventArgs) Handles leftSolidToolStripButton.ButtonClick
        ' The left-edge button and menu item both apply a solid black left border.
        SetSelectionBorder(BorderPositions.Left, BorderLineStyle.Solid)
    End Sub

    Private Sub leftSolidToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles leftSolidToolStripMenuItem.Click
        SetSelectionBorder(BorderPositions.Left, BorderLineStyle.Solid)
    End Sub

End Class
