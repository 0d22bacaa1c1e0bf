' Exposes the ReoGrid worksheet through a 1-based row and column interface: styling (font, fill,
' borders, alignment), cell values and formulas, per-cell custom fields, header text and sizes,
' and sheet management. Nearly every member subtracts 1 from each row, column or sheet index
' before calling ReoGrid, which counts from 0. Most members act on CurWS or
' ReoGridControl.CurrentWorksheet, so the active worksheet decides which sheet a call changes. The
' range-taking methods read the selection when no explicit range is given. DestroyR tears
' everything down and must be the last call made on the control.
Imports System.Linq
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports unvell.Common
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Rendering
Imports unvell.ReoGrid.Utility

Partial Public Class dorraLix
    Inherits System.Windows.Forms.UserControl

    Public Sub SetFont(cFont As String, nFont As Single, nBold As Integer, Optional nRow1 As Integer = 0, Optional nCol1 As Integer = 0, Optional nRow2 As Integer = 0, Optional nCol2 As Integer = 0)
        ' A nonzero nRow1 means the caller gives an inclusive 1-based block, turned into a 0-based
        ' start plus a row and column count. For example, rows 2..5 and columns 3..4 give
        ' RangePosition(1, 2, 4, 2). Only nRow1 is tested, so nRow1 = 0 falls back to the current
        ' selection whatever the other three hold.
        Dim Range As RangePosition = IIf(nRow1 <> 0, New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1), CurWS.SelectionRange)
        ' Starts from the range's current styles, so only the flags added below change and other
        ' style settings are written back as they were.
        Dim style As WorksheetRangeStyle = CurWS.GetRangeStyles(Range)
        If Not String.IsNullOrEmpty(cFont) Then
            style.Flag = style.Flag Or PlainStyleFlag.FontName
            style.FontName = cFont
        End If
        ' A zero or NaN size leaves the font size untouched.
        If Not Single.IsNaN(nFont) And nFont <> 0 Then
            style.Flag = style.Flag Or PlainStyleFlag.FontSize
            style.FontSize = nFont
        End If
        Dim nBoldN As Integer
        ' nBold goes through a string-to-integer parse. Any nonzero result counts as bold.
        Integer.TryParse(nBold, nBoldN)
        ' Both branches set the bold flag, so every call writes Bold explicitly: nonzero makes the
        ' text bold and zero clears bold.
        If nBoldN Then
            style.Flag = style.Flag Or PlainStyleFlag.FontStyleBold
            style.Bold = True
        Else
            style.Flag = style.Flag Or PlainStyleFlag.FontStyleBold
            style.Bold = False
        End If
        CurWS.SetRangeStyles(Range, style)
    End Sub
    Public Sub SetPattern(nColor As Integer, Optional nRow1 As Integer = 0, Optional nCol1 As Integer = 0, Optional nRow2 As Integer = 0, Optional nCol2 As Integer = 0)
        Dim Range As RangePosition = IIf(nRow1 <> 0, New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1), CurWS.SelectionRange)
        ' A fresh style with only the BackColor flag changes just the fill and leaves the other
        ' styles of the range alone.
        Dim style As New WorksheetRangeStyle
        style.Flag = PlainStyleFlag.BackColor
        ' nColor packs red in the low byte, green in the next and blue in the third. For example,
        ' 255 gives (255, 0, 0) and 65280 gives (0, 255, 0). When nColor is -1 the BackColor
        ' assignment is skipped, but the flag is still set.
        If nColor <> -1 Then style.BackColor = Color.FromArgb(nColor And &HFF, (nColor \ 256L) And &HFFL, (nColor \ 65536L) And &HFFL)
        CurWS.SetRangeStyles(Range, style)
    End Sub
    ''' <summary>
    ''' Thiết lập khung
    ''' </summary>
    ''' <param name="nLeft">Left=1</param>
    ''' <param name="nRight">Right=1</param>
    ''' <param name="nTop">Top=1</param>
    ''' <param name="nBottom">Bottom=1</param>
    ''' <param name="nRow1"></param>
    ''' <param name="nCol1"></param>
    ''' <param name="nRow2"></param>
    ''' <param name="nCol2"></param>
    ''' <param name="nColor">Color</param>
    ''' <param name="nBorderPosition">BorderPosition</param>
    ''' <param name="nBorderType">Border Type</param>
    Public Sub SetBorderEx(nLeft As Integer, nRight As Integer, nTop As Integer, nBottom As Integer, Optional nRow1 As Integer = 0, Optional nCol1 As Integer = 0, Optional nRow2 As Integer = 0, Optional nCol2 As Integer = 0, Optional nColor As Integer = 0, Optional nBorderPosition As Integer = 0, Optional nBorderType As Integer = 0)

        ' Resolves the range in the same way as SetFont: an inclusive 1-based block when nRow1 is
        ' nonzero, otherwise the selection.
        Dim Range As RangePosition = IIf(nRow1 <> 0, New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1), CurWS.SelectionRange)

        ' A nonzero nBorderType is used directly as a BorderLineStyle value. Zero means a solid
        ' line.
        Dim bTp As BorderLineStyle = IIf(nBorderType <> 0, nBorderType, BorderLineStyle.Solid)
        ' Decodes the color in the same byte order as SetPattern. The default nColor of 0 gives
        ' black.
        Dim bStyle As New RangeBorderStyle(Color.FromArgb(nColor And &HFF, (nColor \ 256L) And &HFFL, (nColor \ 65536L) And &HFFL), bTp)

        ' A nonzero nBorderPosition is passed straight through as the BorderPositions value, and
        ' nLeft..nBottom are then ignored. Otherwise each side whose flag equals exactly 1 is set
        ' in its own call.
        If nBorderPosition <> 0 Then
            CurWS.SetRangeBordersEx(Range, nBorderPosition, bStyle)
        Else
            If nLeft = 1 Then CurWS.SetRangeBordersEx(Range, BorderPositions.Left, bStyle)
            If nRight = 1 Then CurWS.SetRangeBordersEx(Range, BorderPositions.Right, bStyle)
            If nTop = 1 Then CurWS.SetRangeBordersEx(Range, BorderPositions.Top, bStyle)
            If nBottom = 1 Then CurWS.SetRangeBordersEx(Range, BorderPositions.Bottom, bStyle)
        End If
    End Sub
    ''' <summary>
    ''' Same side and position rules as SetBorderEx, but the line style is always solid and the
    ''' borders go through SetRangeBorders instead of SetRangeBordersEx.
    ''' </summary>
    Public Sub SetBorder(nLeft As Integer, nRight As Integer, nTop As Integer, nBottom As Integer, Optional nRow1 As Integer = 0, Optional nCol1 As Integer = 0, Optional nRow2 As Integer = 0, Optional nCol2 As Integer = 0, Optional nColor As Integer = 0, Optional nBorderPosition As Integer = 0)

        Dim Range As RangePosition = IIf(nRow1 <> 0, New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1), CurWS.SelectionRange)

        Dim bStyle As New RangeBorderStyle(Color.FromArgb(nColor And &HFF, (nColor \ 256L) And &HFFL, (nColor \ 65536L) And &HFFL), BorderLineStyle.Solid)

        If nBorderPosition <> 0 Then
            CurWS.SetRangeBorders(Range, nBorderPosition, bStyle)
        Else
            If nLeft = 1 Then CurWS.SetRangeBorders(Range, BorderPositions.Left, bStyle)
            If nRight = 1 Then CurWS.SetRangeBorders(Range, BorderPositions.Right, bStyle)
            If nTop = 1 Then CurWS.SetRangeBorders(Range, BorderPositions.Top, bStyle)
            If nBottom = 1 Then CurWS.SetRangeBorders(Range, BorderPositions.Bottom, bStyle)
        End If
    End Sub
    ''' <summary>
    ''' Always applies to the current selection. Each argument left at -1 leaves that part of the
    ''' style unchanged, and values with no matching Case are ignored.
    ''' </summary>
    Public Sub SetAlignMent(Optional nHor As Integer = -1, Optional nVert As Integer = -1, Optional nMerge As Integer = -1)
        Dim style As New WorksheetRangeStyle
        ' This first block assigns Flag instead of OR-ing into it, which works only because style
        ' is new and empty. The later blocks OR their flags on top.
        Select Case nHor
            Case 1
                style.Flag = PlainStyleFlag.HorizontalAlign
                style.HAlign = ReoGridHorAlign.General
            Case 2
                style.Flag = PlainStyleFlag.HorizontalAlign
                style.HAlign = ReoGridHorAlign.Left
            ' Codes 3 and 6 both mean center.
            Case 3, 6
                style.Flag = PlainStyleFlag.HorizontalAlign
                style.HAlign = ReoGridHorAlign.Center
            Case 4
                style.Flag = PlainStyleFlag.HorizontalAlign
                style.HAlign = ReoGridHorAlign.Right
            Case 5
                style.Flag = PlainStyleFlag.HorizontalAlign
                style.HAlign = ReoGridHorAlign.DistributedIndent
            Case 7
                style.Flag = PlainStyleFlag.HorizontalAlign
                style.HAlign = ReoGridHorAlign.Center
                ' Code 7 merges the selection before the alignment style is applied, so the
                ' centering also lands on the merged cell.
                CurWS.MergeRange(CurWS.SelectionRange)
            Case -1, 0
        End Select
        Select Case nVert
            Case 1
                style.Flag = style.Flag Or PlainStyleFlag.VerticalAlign
                style.VAlign = ReoGridVerAlign.Top
            Case 2
                style.Flag = style.Flag Or PlainStyleFlag.VerticalAlign
                style.VAlign = ReoGridVerAlign.Middle
            Case 3
                style.Flag = style.Flag Or PlainStyleFlag.VerticalAlign
                style.VAlign = ReoGridVerAlign.Bottom
            Case -1, 0
        End Select
        ' Despite its name, nMerge controls text wrapping: 1 breaks at words and 0 turns wrapping
        ' off. Because the default is -1, an explicit 0 is needed to switch wrapping off.
        Select Case nMerge
            Case 1
                style.Flag = style.Flag Or PlainStyleFlag.TextWrap
                style.TextWrapMode = TextWrapMode.WordBreak
            Case 0
                style.Flag = style.Flag Or PlainStyleFlag.TextWrap
                style.TextWrapMode = TextWrapMode.NoWrap
            Case -1
        End Select
        CurWS.SetRangeStyles(CurWS.SelectionRange, style)
    End Sub
    Public Sub DeleteSheet(nSheet As Integer)
        ' nSheet is 1-based.
        ReoGridControl.RemoveWorksheet(nSheet - 1)
    End Sub
    Public Sub InsertSheet(nSheet)
        ' nSheet is not used. A new worksheet is created and handed to AddWorksheet.
        ReoGridControl.AddWorksheet(ReoGridControl.CreateWorksheet())
    End Sub

    Public Function GetCellText(nRow As Integer, nCol As Integer) As Object
        ' Returns the cell's data object from the worksheet indexer, not display text. Use TextRC
        ' for text with Nothing mapped to "".
        Return ReoGridControl.CurrentWorksheet(nRow - 1, nCol - 1)
    End Function
    Public Sub SetCellText(nRow As Integer, nCol As Integer, cText As String)
        ' Writes through the same indexer that GetCellText reads from.
        ReoGridControl.CurrentWorksheet(nRow - 1, nCol - 1) = cText
    End Sub
    Public Property IsAutoHeight(nRow As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.RowHeaders(nRow - 1).IsAutoHeight
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.RowHeaders(nRow - 1).IsAutoHeight = CBool(value)
        End Set
    End Property
    Public ReadOnly Property RowBottom(nRow As Integer)
        Get
            Return CurWS.RowHeaders(nRow - 1).Bottom
        End Get
    End Property
    Public ReadOnly Property RowTop(nRow As Integer)
        Get
            Return CurWS.RowHeaders(nRow - 1).Top
        End Get
    End Property
    Public Property IsAutoWidth(nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).IsAutoWidth
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).IsAutoWidth = CBool(value)
        End Set
    End Property

    ''' <summary>
    ''' Only the setter matters. The getter always returns "", whatever the cell holds.
    ''' </summary>
    Public Property SetCellData(nRow As Integer, nCol As Integer) As Object
        Get
            Return ""
        End Get
        Set(value As Object)
            CurWS.SetCellData(nRow - 1, nCol - 1, value)
        End Set
    End Property
    Public Property [sfFormula](nRow As Integer, nCol As Integer)
        Get
            ' CreateAndGetCell makes the cell if it does not exist, so even reading this and the
            ' following per-cell properties can add cells to the sheet.
            Return CurWS.CreateAndGetCell(nRow - 1, nCol - 1).SfFormula
        End Get
        Set(value)
            CurWS.CreateAndGetCell(nRow - 1, nCol - 1).SfFormula = CStr(value)
        End Set
    End Property
    Public Property [hasSfFormula](nRow As Integer, nCol As Integer)
        Get
            Return CurWS.CreateAndGetCell(nRow - 1, nCol - 1)._hasSfFormula
        End Get
        Set(value)
            CurWS.CreateAndGetCell(nRow - 1, nCol - 1)._hasSfFormula = CBool(value)
        End Set
    End Property
    Public Property [Formula](nRow As Integer, nCol As Integer)
        Get
            Return CurWS.CreateAndGetCell(nRow - 1, nCol - 1).Formula
        End Get
        Set(value)
            CurWS.CreateAndGetCell(nRow - 1, nCol - 1).Formula = value.ToString
        End Set
    End Property
    Public ReadOnly Property isMergedCell(nRow As Integer, nCol As Integer) As Boolean
        Get
            Return CurWS.CreateAndGetCell(nRow - 1, nCol - 1).IsMergedCell
        End Get
    End Property
    Public ReadOnly Property MergetStartCol(nRow As Integer, nCol As Integer) As Integer
        Get
            ' Converts the 0-based column of the merge start back to the caller's 1-based
            ' numbering.
            Return CurWS.CreateAndGetCell(nRow - 1, nCol - 1).GetMergetStartPos().Col + 1
        End Get
    End Property
    '---------------------------------------------------------------
    Public Property TextRC(nRow As Integer, nCol As Integer)
        Get
            ' Maps a Nothing text to "" so callers can always treat the result as a string.
            Return If(ReoGridControl.CurrentWorksheet.GetCellText(nRow - 1, nCol - 1), "")
        End Get
        Set(value)
            CurWS.SetCellData(nRow - 1, nCol - 1, value)
        End Set
    End Property
    '---------------------------------------------------------------
    Public Property Cells(nRow As Integer, cCol As String) As Cell
        Get
            ' Builds an A1-style address from the letters and the row number. For example, row 3
            ' with "b" gives "B3". The setter does nothing.
            Return CurWS.CreateAndGetCell(cCol.ToUpper() + nRow.ToString())
        End Get
        Set(value As Cell)
        End Set
    End Property
    '---------------------------------------------------------------
    Public Property [isReadOnly](nRow As Integer, nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1).IsReadOnly
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1).IsReadOnly = CBool(value)
        End Set
    End Property
    Public Property [_FMD](nRow As Integer, nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._FMD
        End Get
        Set(value)
            ' The value is converted with CInt before it is stored, so non-numeric input throws
            ' instead of being stored. _sfLen, _sfDec and _sfRecno below do the same, while
            ' _sfType stores CStr(value).
            ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._FMD = CInt(value)
        End Set
    End Property
    Public Property [_sfLen](nRow As Integer, nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._sfLen
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._sfLen = CInt(value)
        End Set
    End Property
    Public Property [_sfDec](nRow As Integer, nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._sfDec
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._sfDec = CInt(value)
        End Set
    End Property
    Public Property [_sfType](nRow As Integer, nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._sfType
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._sfType = CStr(value)
        End Set
    End Property
    Public Property [_sfRecno](nRow As Integer, nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._sfRecNo
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.CreateAndGetCell(nRow - 1, nCol - 1)._sfRecNo = CInt(value)
        End Set
    End Property

    Public Property ControlSource() As String
        Get
            ' A single worksheet-level value, separate from the per-column ControlSource on each
            ' column header below.
            Return CurWS.ControlSource
        End Get
        Set(value As String)
            CurWS.ControlSource = value
        End Set
    End Property
    Public Property [ColControlSource](nCol As Integer)
        Get
            Dim cText As String = ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).ControlSource
            ' Converts an unset column ControlSource to "".
            Return IIf(cText Is Nothing, "", cText)
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).ControlSource = CStr(value)
        End Set
    End Property
    Public ReadOnly Property [CellAddres](nRow As Integer, nCol As Integer)
        Get
            ' Passes a 1-by-1 size, so the result is the address of a single cell.
            Return RGUtility.ToAddress(nRow - 1, nCol - 1, 1, 1, True)
        End Get
    End Property
    Public Property [ColText](nCol As Integer)
        Get
            Dim cText As String = ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).Text
            ' The column and row header text getters return "" instead of Nothing.
            Return IIf(cText Is Nothing, "", cText)
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).Text = CStr(value)
        End Set
    End Property
    Public Property [RowText](nRow As Integer)
        Get
            Dim cText As String = ReoGridControl.CurrentWorksheet.RowHeaders(nRow - 1).Text
            Return IIf(cText Is Nothing, "", cText)
        End Get
        Set(value)
            ReoGridControl.CurrentWorksheet.RowHeaders(nRow - 1).Text = CStr(value)
        End Set
    End Property
    Public Property [RowHeight](nRow As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.RowHeaders(nRow - 1).Height
        End Get
        Set(value)
            ' CUShort throws OverflowException for values outside 0..65535. Auto height is
            ' switched off afterwards so that the fixed height just set stays in place.
            ReoGridControl.CurrentWorksheet.RowHeaders(nRow - 1).Height = CUShort(value)
            ReoGridControl.CurrentWorksheet.RowHeaders(nRow - 1).IsAutoHeight = False
        End Set
    End Property
    Public ReadOnly Property [Column](nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1)
        End Get
    End Property
    Public Property [ColWidth](nCol As Integer)
        Get
            Return ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).Width
        End Get
        Set(value)
            ' Same range rule as RowHeight. Auto width is switched off so that the set width stays
            ' in place.
            ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).Width = CUShort(value)
            ReoGridControl.CurrentWorksheet.ColumnHeaders(nCol - 1).IsAutoWidth = False
        End Set
    End Property
    Public Property [SheetName](nIndex As Integer)
        Get
            Return ReoGridControl.Worksheets(nIndex - 1).Name
        End Get
        Set(value)
            ' The name is cut to its first 31 characters before it is assigned.
            ReoGridControl.Worksheets(nIndex - 1).Name = Strings.Left(CStr(value), 31)
        End Set
    End Property
    Public Sub DestroyR()
        ' Always removes index 0 until none are left, since removing a sheet shifts the rest down.
        ' Each sheet is removed from the control before it is disposed.
        While ReoGridControl.Worksheets.Count > 0
            Dim ws As Worksheet = ReoGridControl.Worksheets(0)
            ReoGridControl.RemoveWorksheet(ws)
            ws.Dispose()
        End While
        ' Clears PartGrid, then disposes the grid and finally this control. No member can be used
        ' after this call.
        PartGrid = Nothing
        Me.ReoGridControl.Dispose()
        Me.Dispose(True)
    End Sub

End Class
