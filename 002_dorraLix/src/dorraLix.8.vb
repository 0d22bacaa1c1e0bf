' Toolbar, menu and editing handlers of the dorraLix user control turn user actions into changes
' on the ReoGrid worksheet, and public helpers place checkbox and image bodies into cells and set
' data formats. Most handlers build a WorksheetRangeStyle or a format action for the current
' selection and run it through ReoGridControl.DoAction, where the style's Flag selects which
' properties change. The public helpers take 1-based row and column numbers and subtract one
' before addressing the zero-based worksheet, and events raised by cell bodies are passed on to
' EventObj. State shared with the rest of the class includes CurWS; the isUIUpdating flag, which
' while True stops several control handlers from writing to the sheet; and the oCellValue box,
' which mirrors the selected cell and writes its text back when it loses focus.
Imports System.Drawing.Printing
Imports System.Resources
Imports System.Windows.Forms.VisualStyles
Imports unvell.ReoGrid


Partial Public Class dorraLix
    Inherits System.Windows.Forms.UserControl


    'Paste New 20210515
    Private Sub leftBoldToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles leftBoldToolStripMenuItem.Click
        ' The left-border menu items all pass 4 as the first argument and differ only in the
        ' second, while the right-border handlers below pass 8, so a new border variant only needs
        ' another pair sent to SetSelectionBorder.
        SetSelectionBorder(4, 12)
    End Sub

    Private Sub leftDotToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles leftDotToolStripMenuItem.Click
        SetSelectionBorder(4, 2)
    End Sub

    Private Sub leftDashToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles leftDashToolStripMenuItem.Click
        SetSelectionBorder(4, 3)

    End Sub
    ''' <summary>
    ''' The split button's own click and the solid menu item under it send the same pair, so
    ''' clicking either one gives the same right border.
    ''' </summary>
    Private Sub rightSolidToolStripButton_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles rightSolidToolStripButton.ButtonClick
        SetSelectionBorder(8, 1)

    End Sub
    Private Sub rightSolidToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rightSolidToolStripMenuItem.Click
        SetSelectionBorder(8, 1)

    End Sub

    Private Sub rightBoldToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rightBoldToolStripMenuItem.Click
        SetSelectionBorder(8, 12)

    End Sub

    Private Sub rightDotToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rightDotToolStripMenuItem.Click
        SetSelectionBorder(8, 2)

    End Sub

    Private Sub rightDashToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rightDashToolStripMenuItem.Click
        SetSelectionBorder(8, 3)

    End Sub

    Private Sub boldToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles boldToolStripButton.Click
        ' Setting Flag to only the bold bit makes SetRangeStyleAction change the bold state and
        ' leave every other style property of the selected cells as it was; the button's Checked
        ' state decides whether bold is switched on or off.
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.FontStyleBold
        style.Bold = boldToolStripButton.Checked
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub
    Private Sub undoToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles undoToolStripButton.Click
        ' Undo and Redo walk the actions issued through ReoGridControl.DoAction elsewhere in this
        ' class.
        ReoGridControl.Undo()
    End Sub

    Private Sub redoToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles redoToolStripButton.Click
        ReoGridControl.Redo()
    End Sub

    Private Sub createHeader_Click(ByVal sender As Object, ByVal e As EventArgs) Handles createHeader.Click
        ' Header formatting runs as two separate actions: first a solid black border on every edge
        ' of the selection, then one style that carries seven properties at once.
        ReoGridControl.DoAction(New Actions.SetRangeBorderAction(ReoGridControl.CurrentWorksheet.SelectionRange, BorderPositions.All,
                        New RangeBorderStyle(unvell.ReoGrid.Graphics.SolidColor.Black, BorderLineStyle.Solid)))

        Dim style As New WorksheetRangeStyle
        ' Each flag combined with Or here matches one property set on the following lines; a
        ' property set without its flag is not applied to the range.
        style.Flag = PlainStyleFlag.BackColor Or PlainStyleFlag.FontSize Or PlainStyleFlag.FontName Or
                PlainStyleFlag.FontStyleBold Or PlainStyleFlag.HorizontalAlign Or PlainStyleFlag.VerticalAlign Or PlainStyleFlag.TextWrap
        ' Color.FromArgb with three arguments takes red, green and blue components and gives a
        ' fully opaque color.
        style.BackColor = Color.FromArgb(255, 204, 153)
        style.FontName = "Arial"
        style.FontSize = 8
        style.Bold = True
        style.HAlign = ReoGridHorAlign.Center
        style.VAlign = ReoGridVerAlign.Middle
        style.TextWrapMode = TextWrapMode.WordBreak
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub
    Private Sub italicToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles italicToolStripButton.Click
        ' Italic, underline and strikethrough follow the bold handler's pattern: one flag, with
        ' the on/off value taken from the button's Checked state.
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.FontStyleItalic
        style.Italic = italicToolStripButton.Checked
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub underlineToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles underlineToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.FontStyleUnderline
        style.Underline = underlineToolStripButton.Checked
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub strikethroughToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles strikethroughToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.FontStyleStrikethrough
        style.Strikethrough = strikethroughToolStripButton.Checked
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub textWrapToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles textWrapToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.TextWrap
        ' IIf returns Object, so the chosen mode is cast back to TextWrapMode; checked means
        ' word-break wrapping, unchecked turns wrapping off.
        style.TextWrapMode = CType(IIf(textWrapToolStripButton.Checked, TextWrapMode.WordBreak, TextWrapMode.NoWrap), TextWrapMode)
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub textAlignLeftToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles textAlignLeftToolStripButton.Click
        ' The horizontal alignment handlers differ only in the HAlign value; the single flag keeps
        ' vertical alignment, fonts and colors of the selection untouched.
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.HorizontalAlign
        style.HAlign = ReoGridHorAlign.Left
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub textAlignRightToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles textAlignRightToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.HorizontalAlign
        style.HAlign = ReoGridHorAlign.Right
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub textAlignCenterToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles textAlignCenterToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.HorizontalAlign
        style.HAlign = ReoGridHorAlign.Center
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub distributedIndentToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles distributedIndentToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.HorizontalAlign
        style.HAlign = ReoGridHorAlign.DistributedIndent
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    ''' <summary>
    ''' The vertical alignment handlers work the same way, with only the VerticalAlign flag set.
    ''' </summary>
    Private Sub textAlignTopToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles textAlignTopToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.VerticalAlign
        style.VAlign = ReoGridVerAlign.Top
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub textAlignMiddleToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles textAlignMiddleToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.VerticalAlign
        style.VAlign = ReoGridVerAlign.Middle
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    Private Sub textAlignBottomToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles textAlignBottomToolStripButton.Click
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.VerticalAlign
        style.VAlign = ReoGridVerAlign.Bottom
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub

    ''' <summary>
    ''' SetCellCheckBox(1, 1), for example, puts the checkbox into the worksheet's cell (0, 0). The
    ''' click command string is stored on the checkbox body, and CheckChanged is routed to
    ''' checkbox_CheckChanged, which reports the cell to EventObj.
    ''' </summary>
    Public Sub SetCellCheckBox(nRow As Integer, nCol As Integer, Optional cClickCommand As String = "")
        Dim oCheckBox As New sfCellCheckBox
        oCheckBox.ClickCommand = cClickCommand
        CurWS(nRow - 1, nCol - 1) = New Object() {oCheckBox}
        AddHandler oCheckBox.CheckChanged, AddressOf checkbox_CheckChanged
        Dim oCell = CType(CurWS.CreateAndGetCell(nRow - 1, nCol - 1).Body, sfCellCheckBox)
    End Sub

    Public Sub SetCellImageButton(nRow As Integer, nCol As Integer, Optional cImage As String = "", Optional cClickCommand As String = "")
        Dim oImageButton As New sfImageButton
        ' The image is loaded from file only when a path is given; an empty path leaves the button
        ' without an image.
        If Not String.IsNullOrEmpty(cImage) Then oImageButton.Image = Image.FromFile(cImage)
        CurWS(nRow - 1, nCol - 1) = New Object() {oImageButton}
        AddHandler oImageButton.Click, AddressOf imageButton_Click
    End Sub


    ''' <summary>
    ''' Reads the existing body of the cell and casts it, so the cell is expected to already hold an
    ''' sfImageButton placed by SetCellImageButton; an empty path clears the image instead of
    ''' loading one.
    ''' </summary>
    Public Sub SetImageButton(nRow As Integer, nCol As Integer, Optional cImage As String = "")
        Dim oImageButton = CType(CurWS.CreateAndGetCell(nRow - 1, nCol - 1).Body, sfImageButton)
        If String.IsNullOrEmpty(cImage) Then oImageButton.Image = Nothing Else oImageButton.Image = Image.FromFile(cImage)
    End Sub

    ''' <summary>
    ''' The view mode number is stored on the image body as given, and the image is loaded only when
    ''' a path is passed.
    ''' </summary>
    Public Sub SetCellTypeImage(nRow As Integer, nCol As Integer, Optional cImage As String = "", Optional nViewMode As Integer = 0, Optional cClickCommand As String = "")
        Dim oImage As New sfImageCell
        oImage.ViewMode = nViewMode
        If Not String.IsNullOrEmpty(cImage) Then oImage.Image = Image.FromFile(cImage)
        CurWS(nRow - 1, nCol - 1) = New Object() {oImage}
    End Sub


    ''' <summary>
    ''' Same pattern as SetImageButton, for a cell that already holds an sfImageCell body.
    ''' </summary>
    Public Sub SetImageCell(nRow As Integer, nCol As Integer, Optional cImage As String = "")
        Dim oImage = CType(CurWS.CreateAndGetCell(nRow - 1, nCol - 1).Body, sfImageCell)
        If String.IsNullOrEmpty(cImage) Then oImage.Image = Nothing Else oImage.Image = Image.FromFile(cImage)
    End Sub

    Public Sub imageButton_Click(sender As Object, e As unvell.ReoGrid.Events.CellMouseEventArgs)
        Dim oCell As Cell = CType(CType(sender, sfImageButton).Cell, Cell)
        ' Row and column from the cell are zero-based and go to EventObj unchanged; the button
        ' code is 1 for a left click and 2 for any other button, so a right or middle click both
        ' give 2.
        EventObj.OnCellMouseUp(oCell.Row, oCell.Column, CInt(IIf(e.Buttons.ToString = "Left", 1, 2)))
    End Sub

    Public Sub checkbox_CheckChanged(sender As Object, e As Object)
        Dim oCheckBox = CType(sender, sfCellCheckBox)
        ' Hands the hosting Cell itself to EventObj.OnCheckBoxClick rather than a row and column
        ' pair.
        EventObj.OnCheckBoxClick(CType(oCheckBox.Cell, Cell))
    End Sub


    Private Sub patternToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles patternToolStripButton.Click
        Dim colorDlg As New ColorDialog

        ' The dialog opens on the selection's current background color, and the new color is
        ' applied only when the user confirms with OK; cancelling leaves the cells unchanged.
        colorDlg.Color = CType(CurWS.GetRangeStyles(CurWS.SelectionRange).BackColor, Color)
        If (colorDlg.ShowDialog = DialogResult.OK) Then
            Dim style As New WorksheetRangeStyle
            style.Flag = PlainStyleFlag.BackColor
            style.BackColor = colorDlg.Color
            ReoGridControl.DoAction(New Actions.SetRangeStyleAction(CurWS.SelectionRange, style))
        End If
    End Sub

    Private Sub ToolStripClearFormat_Click(sender As Object, e As EventArgs) Handles ToolStripClear.Click
        ' The selection is cleared four times, each call with a different content flag and True as
        ' its third argument; afterwards a back-color-only style built from a fresh
        ' WorksheetRangeStyle is applied to the selection through DoAction.
        CurWS.ClearRangeContent(CurWS.SelectionRange, 32, True)
        CurWS.ClearRangeContent(CurWS.SelectionRange, 8, True)
        CurWS.ClearRangeContent(CurWS.SelectionRange, 16, True)
        CurWS.ClearRangeContent(CurWS.SelectionRange, 2, True)

        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.BackColor
        style.BackColor = style.BackColor
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))

    End Sub

    ''' <summary>
    ''' Fills the font size box with a fixed list of Single values and shows ReoGrid's default
    ''' worksheet font size as its starting text; the font name box gets the name of every font
    ''' family installed on the system.
    ''' </summary>
    Private Sub LoadFont()
        ' Add font sizes.
        fontSizeToolStripComboBox.Items.AddRange(New Object() {5.0F, 6.0F, 7.0F, 8.0F, 9.0F, 10.0F, 10.5F, 11.0F, 11.5F, 12.0F, 12.5F, 14.0F, 16.0F, 18.0F, 20.0F, 22.0F, 24.0F, 26.0F, 28.0F, 30.0F, 32.0F, 34.0F, 38.0F, 46.0F, 58.0F, 64.0F, 78.0F, 92.0F})
        fontSizeToolStripComboBox.Text = unvell.ReoGrid.Worksheet.DefaultStyle.FontSize.ToString()

        ' Add font names.
        For Each ff As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
            fontNameToolStripComboBox.Items.Add(ff.Name)
        Next
    End Sub

    'Printing
    Private Sub printPreviewToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printPreviewToolStripButton.Click
        PrintPreview(0)
        ' CurWS is reassigned from the control's current worksheet after the preview returns, and
        ' because CurWS is declared WithEvents, the Handles CurWS.SelectionRangeChanged
        ' subscription below follows the new object.
        CurWS = ReoGridControl.CurrentWorksheet
        CurWS.SetSettings(67108864, True)
    End Sub

    Private Sub enlargeFontToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles enlargeFontToolStripButton.Click

        ' True steps the selection's font size up and False steps it down; UpdateMenuAndToolStrips
        ' runs afterwards so the toolbar shows the resulting size.
        ReoGridControl.DoAction(New Actions.StepRangeFontSizeAction(ReoGridControl.CurrentWorksheet.SelectionRange, True))
        UpdateMenuAndToolStrips()
    End Sub


    Private Sub fontSmallerToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles fontSmallerToolStripButton.Click

        ReoGridControl.DoAction(New Actions.StepRangeFontSizeAction(ReoGridControl.CurrentWorksheet.SelectionRange, False))
        UpdateMenuAndToolStrips()
    End Sub


    ''' <summary>
    ''' The decimal and hide-zero controls are shown only for "Number"; any other choice hides them.
    ''' </summary>
    Private Sub formatCellStripDropDownButton_SelectedIndexChanged(sender As Object, e As EventArgs) Handles formatCellStripDropDownButton.SelectedIndexChanged
        'remove number controls if not number format.
        If formatCellStripDropDownButton.Text = "Number" Then
            cbHideZero.Visible = True
            DecimalPlaces.Visible = True
            Dim format As Object = Nothing
            ' Only the selection's start cell is checked, so a mixed selection is judged by its
            ' top-left cell; if that cell is not already Number, decimals reset to 2, otherwise
            ' the current DecimalPlaces value is kept.
            If CurWS.GetCellDataFormat(CurWS.SelectionRange.StartPos, format) <> unvell.ReoGrid.DataFormat.CellDataFormatFlag.Number Then
                ' set default to 2 decimal places
                DecimalPlaces.Value = 2
            End If
        Else
            cbHideZero.Visible = False
            DecimalPlaces.Visible = False
        End If

        ' While isUIUpdating is True the visibility still changes but no format is written, so
        ' setting the drop-down from code under that flag does not reformat the selection.
        If isUIUpdating = False Then
            SetCellFormat()
        End If
    End Sub

    Private Sub DecimalPlaces_ValueChanged(sender As Object, e As EventArgs)
        If isUIUpdating = False Then
            SetCellFormat()
        End If
    End Sub


    Private Sub cbHideZero_CheckedChanged(sender As Object, e As EventArgs) Handles cbHideZero.CheckedChanged
        If isUIUpdating = False Then
            SetCellFormat()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the decimal box reapplies the format without the isUIUpdating check.
    ''' </summary>
    Private Sub DecimalPlaces_Leave(sender As Object, e As EventArgs) Handles DecimalPlaces.Leave
        SetCellFormat()
    End Sub

    ''' <summary>
    ''' All coordinates are 1-based, and nRow1 = 0 means the current selection. For rows 2 to 4 and
    ''' columns 1 to 3 the range is RangePosition(1, 0, 3, 3): start row, start column, row count,
    ''' column count. nWordWrap is converted from its integer value to TextWrapMode.
    ''' </summary>
    Public Sub SetRangeWordWrap(Optional nRow1 As Integer = 0, Optional nCol1 As Integer = 0, Optional nRow2 As Integer = 0, Optional nCol2 As Integer = 0, Optional nWordWrap As Integer = 0)
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.TextWrap
        style.TextWrapMode = nWordWrap

        Dim oRange As RangePosition = CType(IIf(nRow1 <> 0, New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1), CurWS.SelectionRange), RangePosition)  '  default to selectionrange if nRow1 = 0
        ' Applied directly with SetRangeStyles rather than through ReoGridControl.DoAction, unlike
        ' the toolbar handlers.
        CurWS.SetRangeStyles(oRange, style)

    End Sub

    ''' <summary>
    ''' nFormat 1 selects Number, 2 General and 3 DateTime; any other value matches no case and
    ''' leaves the range's format as it was. For example, SetRangeFormat(1, 1, 10, 1, 1, 2, False)
    ''' gives the first ten cells of column 1 two decimal places.
    ''' </summary>
    Public Sub SetRangeFormat(nRow1 As Integer, nCol1 As Integer, nRow2 As Integer, nCol2 As Integer, nFormat As Integer, nDecimal As Integer, bHideZero As Boolean, Optional bUseSeparator As Boolean = True)
        ' set number format
        Dim oRange As RangePosition = New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1)

        Select Case nFormat

            Case 1
                ' number
                Dim args = New unvell.ReoGrid.DataFormat.NumberDataFormatter.NumberFormatArgs()
                ' Decimals are narrowed to Short for the formatter arguments.
                args.DecimalPlaces = CType(nDecimal, Short)
                args.HideZero = bHideZero
                ' NegativeStyle is fixed at 3 here and in the parameterless SetCellFormat, so both
                ' paths show negative numbers the same way.
                args.NegativeStyle = 3
                args.UseSeparator = bUseSeparator
                ReoGridControl.CurrentWorksheet.SetRangeDataFormat(oRange, unvell.ReoGrid.DataFormat.CellDataFormatFlag.Number, args)
            Case 2
                ReoGridControl.CurrentWorksheet.SetRangeDataFormat(oRange, unvell.ReoGrid.DataFormat.CellDataFormatFlag.General, Nothing)
            Case 3
                ReoGridControl.CurrentWorksheet.SetRangeDataFormat(oRange, unvell.ReoGrid.DataFormat.CellDataFormatFlag.DateTime, Nothing)
        End Select
    End Sub

    Public Sub SetCellFormat(nRow As Integer, nCol As Integer, nFormat As Integer, nDecimal As Integer, bHideZero As Boolean)
        ' Using the same row and column as both corners gives a one-by-one range, with the
        ' thousands separator always on.
        SetRangeFormat(nRow, nCol, nRow, nCol, nFormat, nDecimal, bHideZero, True)
    End Sub

    ''' <summary>
    ''' Builds the format from the drop-down text and applies it to the selection through DoAction:
    ''' "Number" uses DecimalPlaces and cbHideZero, "Date" and "Text" take no arguments, and any
    ''' other text falls through to General, the initial value of intFlag.
    ''' </summary>
    Private Sub SetCellFormat()
        ' set number format
        Dim intFlag As unvell.ReoGrid.DataFormat.CellDataFormatFlag = unvell.ReoGrid.DataFormat.CellDataFormatFlag.General


        Select Case formatCellStripDropDownButton.Text

            Case "Number"
                intFlag = unvell.ReoGrid.DataFormat.CellDataFormatFlag.Number
                Dim args = New unvell.ReoGrid.DataFormat.NumberDataFormatter.NumberFormatArgs()
                args.DecimalPlaces = Convert.ToInt16(DecimalPlaces.Value)
                args.HideZero = cbHideZero.Checked
                args.NegativeStyle = 3
                args.UseSeparator = True
                ReoGridControl.DoAction(New Actions.SetRangeDataFormatAction(Me.ReoGridControl.CurrentWorksheet.SelectionRange, intFlag, args))

            Case "Date"
                intFlag = unvell.ReoGrid.DataFormat.CellDataFormatFlag.DateTime
                ReoGridControl.DoAction(New Actions.SetRangeDataFormatAction(Me.ReoGridControl.CurrentWorksheet.SelectionRange, intFlag, Nothing))

            Case "Text"
                intFlag = unvell.ReoGrid.DataFormat.CellDataFormatFlag.Text
                ReoGridControl.DoAction(New Actions.SetRangeDataFormatAction(Me.ReoGridControl.CurrentWorksheet.SelectionRange, intFlag, Nothing))
            Case Else
                ReoGridControl.DoAction(New Actions.SetRangeDataFormatAction(Me.ReoGridControl.CurrentWorksheet.SelectionRange, intFlag, Nothing))
        End Select
        ' Focus returns to the grid, so typing goes back to the cells after a format is picked.
        ReoGridControl.Focus()

    End Sub

    Private Sub loadToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles loadToolStripButton.Click
        Dim dlg As New OpenFileDialog
        ' The filter limits the dialog to .xlsx files, and RestoreDirectory puts the process's
        ' current directory back after the dialog closes; the workbook is loaded only on OK.
        dlg.Filter = "xlsx files (*.xlsx)|*.xlsx"
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True

        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ReoGridControl.Load(dlg.FileName)
        End If

    End Sub

    Private Sub saveToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles saveToolStripButton.Click
        ' Same dialog settings as loading; the workbook is written only when the user confirms
        ' with OK.
        Dim dlg As New SaveFileDialog
        dlg.Filter = "xlsx files (*.xlsx)|*.xlsx"
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True

        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ReoGridControl.Save(dlg.FileName)
        End If
    End Sub


    Private Sub copyToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles copyToolStripButton.Click
        ' Copy, cut and paste each show an exception's message in a message box instead of letting
        ' it escape the click handler.
        Try
            CurWS.Copy()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub cutToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cutToolStripButton.Click
        Try
            CurWS.Cut()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    Private Sub pasteToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pasteToolStripButton.Click
        Try
            CurWS.Paste()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Changes nKeyCode in place through ByRef. Forward, codes 192 to 255 are shifted by 848, so
    ''' 192 becomes 1040 and 255 becomes 1103, and seven further codes are mapped one by one.
    ''' Backward is the exact inverse: 1040 to 1103 minus 848 and the same seven pairs reversed.
    ''' Every other code, plain ASCII letters included, passes through unchanged in both directions.
    ''' </summary>
    Private Sub ConvertAsciiToUtf(ByRef nKeyCode As Integer, Optional bToBack As Boolean = False)  ' Funktion konvertiert ALT-ASCII Code zu UTF 8 Code (Darstellung am Bildschirm) und umgekehrt
        ' Konvertierung mu√ü aufgrund Unterschied Windows-Font-Druckertabelle <-> Windows-Bildschirmtabelle durchgef√ºhrt werden
        If Not bToBack Then
            ' Konvertierung Ascii -> Utf8
            If (nKeyCode >= 192 And nKeyCode <= 255) Then
                nKeyCode = nKeyCode + 848
            ElseIf (nKeyCode = 179) Then
                nKeyCode = 1110
            ElseIf (nKeyCode = 178) Then
                nKeyCode = 1030
            ElseIf (nKeyCode = 175) Then
                nKeyCode = 1031
            ElseIf (nKeyCode = 191) Then
                nKeyCode = 1111
            ElseIf (nKeyCode = 170) Then
                nKeyCode = 1028
            ElseIf (nKeyCode = 186) Then
                nKeyCode = 1108
            ElseIf (nKeyCode = 185) Then
                nKeyCode = 8470
            End If
        Else
            ' Konvertierung Utf8 -> Ascii
            If (nKeyCode >= 1040 And nKeyCode <= 1103) Then
                ' None of the seven single codes lies within 1040 to 1103, so this range and the
                ' single cases never overlap and a value converted forward and back returns to its
                ' start.
                nKeyCode = nKeyCode - 848
            ElseIf (nKeyCode = 1110) Then
                nKeyCode = 179
            ElseIf (nKeyCode = 1030) Then
                nKeyCode = 178
            ElseIf (nKeyCode = 1031) Then
                nKeyCode = 175
            ElseIf (nKeyCode = 1111) Then
                nKeyCode = 191
            ElseIf (nKeyCode = 1028) Then
                nKeyCode = 170
            ElseIf (nKeyCode = 1108) Then
                nKeyCode = 186
            ElseIf (nKeyCode = 8470) Then
                nKeyCode = 185
            End If
        End If
    End Sub


    ''' <summary>
    ''' The ComRegisterFunction and ComUnregisterFunction attributes make .NET COM registration call
    ''' these shared methods when the assembly is registered or unregistered; both pass the type on
    ''' to ComRegistration.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()>
    Public Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()>
    Public Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub


    Private Sub ReoGridControl_SelectionRangeChanged(sender As Object, e As unvell.ReoGrid.Events.RangeEventArgs) Handles CurWS.SelectionRangeChanged
        ' The value box is refreshed only while it is visible, and it shows the data of the new
        ' range's top-left cell.
        If oCellValue.Visible Then
            oCellValue.Text = CStr(CurWS.GetCellData(e.Range.Row, e.Range.Col))
        End If
    End Sub

    Private Sub oCellValue_Leave(sender As Object, e As EventArgs) Handles oCellValue.Leave
        ' The text goes to the focused cell, not to the selection start, and is written through
        ' SetCellDataAction so Undo can revert it; CreateAndGetCell creates the cell if it does
        ' not exist yet.
        Dim oPos As CellPosition = CurWS.FocusPos
        Dim oCell = CurWS.CreateAndGetCell(oPos)
        If oCell IsNot Nothing Then
            ReoGridControl.DoAction(New Actions.SetCellDataAction(CurWS.FocusPos, oCellValue.Text))
        End If
    End Sub

    Private Sub oCellValue_KeyPress(sender As Object, e As KeyPressEventArgs) Handles oCellValue.KeyPress
        ' Moving focus to the grid fires oCellValue's Leave, which commits the text; the Enter
        ' character itself then passes through the conversion below unchanged, since 13 is not
        ' among the converted codes.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            ReoGridControl.Focus()
        End If
        ' Each typed character goes through the forward conversion, so a key with code 200 reaches
        ' the box as code 1048.
        Dim nKey = Convert.ToInt16(e.KeyChar)
        ConvertAsciiToUtf(nKey, False)
        e.KeyChar = Convert.ToChar(nKey)
    End Sub

    Private Sub DecimalPlaces_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Moving focus back to the grid fires DecimalPlaces_Leave, which reapplies the cell
        ' format.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            ReoGridControl.Focus()
        End If
    End Sub

    Private Sub styleBrushToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles styleBrushToolStripButton.Click
        SetSelection(1, 1, 1, 1)
    End Sub


    Private Sub fontNameToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles fontNameToolStripComboBox.SelectedIndexChanged
        ' The font name is applied both when a list entry is picked and when the box loses focus,
        ' so a typed name also takes effect on leaving; both paths respect isUIUpdating.
        If isUIUpdating = False Then
            _SetFontName()
        End If
    End Sub

    Private Sub fontNameToolStripComboBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles fontNameToolStripComboBox.Leave
        If isUIUpdating = False Then
            _SetFontName()
        End If
    End Sub

    Private Sub fontSizeToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles fontSizeToolStripComboBox.SelectedIndexChanged
        If isUIUpdating = False Then
            _SetFontSize()
        End If
    End Sub

    Private Sub fontSizeToolStripComboBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles fontSizeToolStripComboBox.Leave
        ' Unlike the other font handlers, leaving the size box applies the size without the
        ' isUIUpdating check.
        _SetFontSize()
    End Sub

    ''' <summary>
    ''' Only the FontName flag is set, so size and style of the selection stay as they were; the box
    ''' text is used as typed, without checking it against the installed families.
    ''' </summary>
    Private Sub _SetFontName()
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.FontName
        style.FontName = fontNameToolStripComboBox.Text
        ReoGridControl.DoAction(New Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, style))
    End Sub


End Class
