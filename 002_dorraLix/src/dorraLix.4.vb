' Wraps a ReoGrid spreadsheet control in a UserControl and exposes its sheets, cell styles,
' printing, filtering and freezing through simple properties and methods. Callers pass 1-based row
' and column numbers, and most members turn a pair of corners into ReoGrid's 0-based start plus
' row and column counts before acting on the current worksheet. The current worksheet is reached
' through the CurWS field in some places and through ReoGridControl.CurrentWorksheet in others.
' CreateFilter stores the filter object that ApplyFilter later reuses. The margin setters and
' PageSetupDlg share the underscore margin fields. PageSetupDlg sets the Modified flag when the
' user confirms.
Imports System.Runtime
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Actions
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.Drawing
Imports unvell.ReoGrid.Print

Partial Public Class dorraLix
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Worksheet that most setters and methods read and change; WithEvents lets handlers in the
    ''' class bind to its events.
    ''' </summary>
    Public WithEvents CurWS As Worksheet


#Region " Properties "

    ''' <summary>
    ''' With nRow1 left at 0 the getter and setter use the current selection; otherwise the four
    ''' 1-based corners become a RangePosition, e.g. rows 2..5 and columns 3..4 give
    ''' RangePosition(1, 2, 4, 2).
    ''' </summary>
    Public Property WordWrap(Optional ByVal nRow1 As Integer = 0, Optional ByVal nCol1 As Integer = 0, Optional ByVal nRow2 As Integer = 0, Optional ByVal nCol2 As Integer = 0) As Integer
        Get
            Dim oRange As RangePosition = IIf(nRow1 <> 0, New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1), CurWS.SelectionRange)
            Return CurWS.GetRangeStyles(oRange).TextWrapMode
        End Get
        Set(ByVal value As Integer)
            Dim style As New WorksheetRangeStyle
            Dim oRange As RangePosition
            ' Only the TextWrap flag is set, so SetRangeStyles changes the wrap mode and leaves
            ' the range's other styles as they are.
            style.Flag = PlainStyleFlag.TextWrap
            style.TextWrapMode = value
            oRange = IIf(nRow1 <> 0, New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1), CurWS.SelectionRange)
            CurWS.SetRangeStyles(oRange, style)
        End Set
    End Property


    ''' <summary>
    ''' Colours are integers in Win32 layout, with red in the low byte, green in the next and blue
    ''' in the third. ColorTranslator.ToWin32 in the getter returns the same layout, so a value that
    ''' is set reads back unchanged.
    ''' </summary>
    Public Property FontColor() As Integer
        Set(ByVal nColor As Integer)
            Dim style As New WorksheetRangeStyle
            style.Flag = PlainStyleFlag.TextColor
            ' Integer division binds tighter than And, so 65280 (&HFF00) gives red 0, green 255
            ' and blue 0.
            style.TextColor = System.Drawing.Color.FromArgb(nColor And 255, nColor \ 256 And 255, nColor \ 65536 And 255)
            CurWS.SetRangeStyles(CurWS.SelectionRange, style)
        End Set
        Get
            Return ColorTranslator.ToWin32(Me.CurWS.GetRangeStyles(Me.CurWS.SelectionRange).TextColor)
        End Get
    End Property

    ''' <summary>
    ''' Colours the text of an explicit 1-based range rather than the selection, using the same
    ''' colour integer layout as FontColor.
    ''' </summary>
    Public Sub SetRangeFontColor(ByVal nRow1 As Integer, ByVal nCol1 As Integer, ByVal nRow2 As Integer, ByVal nCol2 As Integer, ByVal nColor As Integer)
        Dim oRange As New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1)
        Dim oStyle As New WorksheetRangeStyle
        oStyle.Flag = PlainStyleFlag.TextColor
        ' A colour of 0 maps straight to the named Color.Black; any other value is split into its
        ' red, green and blue bytes, e.g. 255 gives pure red.
        If nColor = 0 Then
            oStyle.TextColor = Color.Black
        Else
            oStyle.TextColor = System.Drawing.Color.FromArgb(nColor And 255, nColor \ 256 And 255, nColor \ 65536 And 255)
        End If
        CurWS.SetRangeStyles(oRange, oStyle)
    End Sub

    ''' <summary>
    ''' Each of these worksheet-setting properties turns one flag on or off for the current
    ''' worksheet only, and reads it back from that sheet.
    ''' </summary>
    Public Property Formula_AutoUpdateReferenceCell() As Boolean
        Set(ByVal entry As Boolean)
            ReoGridControl.CurrentWorksheet.SetSettings(WorksheetSettings.Formula_AutoUpdateReferenceCell, entry)
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.Formula_AutoUpdateReferenceCell)
        End Get
    End Property

    Public Property Edit_DragSelectionToFillSerial() As Boolean
        Set(ByVal entry As Boolean)
            ReoGridControl.CurrentWorksheet.SetSettings(WorksheetSettings.Edit_DragSelectionToFillSerial, entry)
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.Edit_DragSelectionToFillSerial)
        End Get
    End Property

    Public Property Edit_DragSelectionToMoveCells() As Boolean
        Set(ByVal entry As Boolean)
            ReoGridControl.CurrentWorksheet.SetSettings(WorksheetSettings.Edit_DragSelectionToMoveCells, entry)
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.Edit_DragSelectionToMoveCells)
        End Get
    End Property

    Public Property Behavior_ScrollToFocusCell() As Boolean
        Set(ByVal entry As Boolean)
            ReoGridControl.CurrentWorksheet.SetSettings(WorksheetSettings.Behavior_ScrollToFocusCell, entry)
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.Behavior_ScrollToFocusCell)
        End Get
    End Property

    ''' <summary>
    ''' Plain flag held in _Modified; PageSetupDlg sets it after a confirmed page setup.
    ''' </summary>
    Public Property Modified() As Boolean
        Get
            Return _Modified
        End Get
        Set(ByVal value As Boolean)
            _Modified = value
        End Set
    End Property
    ''' <summary>
    ''' Each margin setter edits a copy of the current margins and assigns it back to PrintSettings.
    ''' It writes both the public field and the underscore field, because PageSetupDlg rebuilds the
    ''' margins from the underscore fields before opening its dialog.
    ''' </summary>
    Public Property TopMargin() As Single
        Get
            Return ReoGridControl.CurrentWorksheet.PrintSettings.Margins.Top
        End Get
        Set(ByVal Value As Single)
            Dim NewMargins As PageMargins = ReoGridControl.CurrentWorksheet.PrintSettings.Margins
            NewMargins.Top = Value
            NewMargins._Top = Value
            ReoGridControl.CurrentWorksheet.PrintSettings.Margins = NewMargins
        End Set
    End Property

    Public Property LeftMargin() As Single
        Get
            Return ReoGridControl.CurrentWorksheet.PrintSettings.Margins.Left
        End Get
        Set(ByVal Value As Single)
            Dim NewMargins As PageMargins = ReoGridControl.CurrentWorksheet.PrintSettings.Margins
            NewMargins.Left = Value
            NewMargins._Left = Value
            ReoGridControl.CurrentWorksheet.PrintSettings.Margins = NewMargins
        End Set
    End Property

    Public Property RightMargin() As Single
        Get
            Return ReoGridControl.CurrentWorksheet.PrintSettings.Margins.Right
        End Get
        Set(ByVal Value As Single)
            Dim NewMargins As PageMargins = ReoGridControl.CurrentWorksheet.PrintSettings.Margins
            NewMargins.Right = Value
            NewMargins._Right = Value
            ReoGridControl.CurrentWorksheet.PrintSettings.Margins = NewMargins
        End Set
    End Property

    Public Property BottomMargin() As Single
        Get
            Return ReoGridControl.CurrentWorksheet.PrintSettings.Margins.Bottom
        End Get
        Set(ByVal Value As Single)
            Dim NewMargins As PageMargins = ReoGridControl.CurrentWorksheet.PrintSettings.Margins
            NewMargins.Bottom = Value
            NewMargins._Bottom = Value
            ReoGridControl.CurrentWorksheet.PrintSettings.Margins = NewMargins
        End Set
    End Property
    ''' <summary>
    ''' Shows or hides both tool strips together. LoadFont runs only when they become visible, and
    ''' _Resize is called after either change.
    ''' </summary>
    Public Property ShowGridProp() As Boolean
        Set(ByVal value As Boolean)
            toolGridProp.Visible = value
            fontToolStrip.Visible = value
            If value Then
                LoadFont()
            End If
            _Resize()
        End Set
        Get
            Return toolGridProp.Visible
        End Get
    End Property

    Public Property View_ShowScrolls() As Boolean
        Set(ByVal Value As Boolean)
            ReoGridControl.SetSettings(WorkbookSettings.View_ShowScrolls, Value)
        End Set
        Get
            Return ReoGridControl.HasSettings(WorkbookSettings.View_ShowScrolls)
        End Get
    End Property

    Public Property Formula_AutoFormat() As Boolean
        Set(ByVal Value As Boolean)
            ReoGridControl.CurrentWorksheet.SetSettings(WorksheetSettings.Formula_AutoFormat, Value)
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.Formula_AutoFormat)
        End Get
    End Property

    Public Property Formula_AutoPickingCellAddress() As Boolean
        Set(ByVal Value As Boolean)
            ReoGridControl.CurrentWorksheet.SetSettings(WorksheetSettings.Formula_AutoPickingCellAddress, Value)
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.Formula_AutoPickingCellAddress)
        End Get
    End Property

    ''' <summary>
    ''' The setter changes every worksheet, but the getter reads only the current one, so a sheet
    ''' added later may differ from the value returned. ShowRowHeading, ShowColHeading and
    ''' EditReadOnly follow the same pattern.
    ''' </summary>
    Public Property ShowGridLines() As Boolean
        Set(ByVal Value As Boolean)
            Dim i As Integer
            For i = 0 To ReoGridControl.Worksheets.Count - 1
                ReoGridControl.Worksheets.Item(i).SetSettings(WorksheetSettings.View_ShowGridLine, Value)
            Next
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.View_ShowGridLine)
        End Get
    End Property

    Public Property ShowRowHeading() As Boolean
        Set(ByVal Value As Boolean)
            Dim i As Integer
            For i = 0 To ReoGridControl.Worksheets.Count - 1
                ReoGridControl.Worksheets.Item(i).SetSettings(WorksheetSettings.View_ShowRowHeader, Value)
            Next
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.View_ShowRowHeader)
        End Get
    End Property

    Public ReadOnly Property NumSheets() As Integer
        Get
            Return ReoGridControl.Worksheets.Count
        End Get
    End Property

    Public Property ShowColHeading() As Boolean
        Set(ByVal Value As Boolean)
            Dim i As Integer
            For i = 0 To ReoGridControl.Worksheets.Count - 1
                ReoGridControl.Worksheets.Item(i).SetSettings(WorksheetSettings.View_ShowColumnHeader, Value)
            Next
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.View_ShowColumnHeader)
        End Get
    End Property

    ''' <summary>
    ''' Besides locking every sheet, read-only mode hides oCellValue and turns off auto-format on
    ''' the current sheet. It also disables both header context menus, and _Resize is called after
    ''' the change; clearing the mode reverses each step.
    ''' </summary>
    Public Property EditReadOnly() As Boolean
        Set(ByVal Value As Boolean)
            Dim i As Integer
            For i = 0 To ReoGridControl.Worksheets.Count - 1
                ReoGridControl.Worksheets.Item(i).SetSettings(WorksheetSettings.Edit_ReadOnly, Value)
            Next
            oCellValue.Visible = Not Value
            AutoFormatCell = Not Value
            ReoGridControl.ColumnHeaderContextMenuStrip.Enabled = Not Value
            ReoGridControl.RowHeaderContextMenuStrip.Enabled = Not Value
            _Resize()
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.Edit_ReadOnly)
        End Get
    End Property

    Public Property oCellValueVisible() As Boolean
        Get
            Return oCellValue.Visible
        End Get
        Set(ByVal value As Boolean)
            oCellValue.Visible = value
            _Resize()
        End Set
    End Property

    Public Property AutoFormatCell() As Boolean
        Set(ByVal Value As Boolean)
            ReoGridControl.CurrentWorksheet.SetSettings(WorksheetSettings.Edit_AutoFormatCell, Value)
        End Set
        Get
            Return ReoGridControl.CurrentWorksheet.HasSettings(WorksheetSettings.Edit_AutoFormatCell)
        End Get
    End Property


    ''' <summary>
    ''' Returns ReoGrid's 0-based MaxContentRow as it is, unlike Row and ActiveRow, which are
    ''' 1-based. LastCol behaves the same way.
    ''' </summary>
    Public ReadOnly Property LastRow() As Integer
        Get
            Return ReoGridControl.CurrentWorksheet.MaxContentRow
        End Get

    End Property

    Public ReadOnly Property LastCol() As Integer
        Get
            Return ReoGridControl.CurrentWorksheet.MaxContentCol
        End Get
    End Property

    Public ReadOnly Property RGrid() As ReoGridControl
        Get
            Return ReoGridControl
        End Get
    End Property

    Public ReadOnly Property SBox() As TextBox
        Get
            Return oSBox
        End Get
    End Property

    ''' <summary>
    ''' Sheet numbers are 1-based: the getter adds 1 to the worksheet index and the setter subtracts
    ''' 1 before selecting from Worksheets.
    ''' </summary>
    Public Property Sheet() As Integer
        Get
            Return ReoGridControl.GetWorksheetIndex(ReoGridControl.CurrentWorksheet) + 1
        End Get
        Set(ByVal value As Integer)
            ReoGridControl.CurrentWorksheet = ReoGridControl.Worksheets.Item(value - 1)
        End Set
    End Property

    Public Property RowCount As Integer
        Get
            Return ReoGridControl.CurrentWorksheet.RowCount
        End Get

        Set(value As Integer)
            ReoGridControl.CurrentWorksheet.RowCount = value
        End Set

    End Property

    Public Property ColumnCount As Integer
        Get
            Return ReoGridControl.CurrentWorksheet.ColumnCount
        End Get

        Set(value As Integer)
            ReoGridControl.CurrentWorksheet.ColumnCount = value
        End Set

    End Property

    ''' <summary>
    ''' Moves focus to a 1-based row and keeps the focused column; unlike Row, this setter never
    ''' grows the sheet.
    ''' </summary>
    Public Property ActiveRow As Integer
        Get
            Return ReoGridControl.CurrentWorksheet.FocusPos.Row + 1
        End Get

        Set(value As Integer)
            CurWS.FocusPos = New CellPosition(value - 1, CurWS.FocusPos.Col)
        End Set

    End Property

    Public Property Row() As Integer
        Get
            Return ReoGridControl.CurrentWorksheet.FocusPos.Row + 1
        End Get

        Set(value As Integer)
            ' If the requested row is at or past RowCount, the sheet grows by 20 rows once before
            ' focusing. For example, with RowCount 100 and value 100, RowCount becomes 120 and
            ' focus goes to index 99.
            If value >= CurWS.RowCount Then
                CurWS.RowCount = CurWS.RowCount + 20
            End If
            CurWS.FocusPos = New CellPosition(value - 1, CurWS.FocusPos.Col)
        End Set

    End Property

    Public Property Col As Integer
        Get
            Return ReoGridControl.CurrentWorksheet.FocusPos.Col + 1
        End Get
        Set(value As Integer)
            CurWS.FocusPos = New CellPosition(CurWS.FocusPos.Row, value - 1)
        End Set

    End Property

    Public Property ActiveCol As Integer
        Get
            Return ReoGridControl.CurrentWorksheet.FocusPos.Col + 1
        End Get

        Set(value As Integer)
            CurWS.FocusPos = New CellPosition(CurWS.FocusPos.Row, value - 1)
        End Set

    End Property

#End Region
#Region " Methods "
    ''' <summary>
    ''' CompactOnce makes the next blocking full collection also compact the large object heap;
    ''' GC.Collect() performs that collection, after which the runtime resets the mode to default.
    ''' </summary>
    Public Sub ClearMem()

        GCSettings.LargeObjectHeapCompactionMode = GCLargeObjectHeapCompactionMode.CompactOnce
        GC.Collect()

    End Sub
    Public Sub ScrollCurrentWorksheet(ByVal OffsetX As Single, ByVal OffSetY As Single)
        ReoGridControl.ScrollCurrentWorksheet(OffsetX, OffSetY)
    End Sub

    ''' <summary>
    ''' With nSRow left at 0 the filter runs again over its existing ApplyRange. columnFilter must
    ''' already have been set by CreateFilter.
    ''' </summary>
    Public Sub ApplyFilter(Optional ByVal nSRow As Integer = 0, Optional ByVal nSCol As Integer = 0, Optional ByVal nERow As Integer = 0, Optional ByVal nECol As Integer = 0)
        Dim oRange As RangePosition

        If nSRow <> 0 Then
            oRange = New RangePosition(nSRow - 1, nSCol - 1, nERow - nSRow + 1, nECol - nSCol + 1)
            columnFilter.ApplyRange = oRange
        End If
        columnFilter.Apply()

    End Sub

    ''' <summary>
    ''' Creates the auto filter through a ReoGrid action rather than by setting it directly. It then
    ''' keeps the filter the action produced so ApplyFilter can reuse it.
    ''' </summary>
    Public Sub CreateFilter(ByVal nSRow As Integer, ByVal nSCol As Integer, ByVal nERow As Integer, ByVal nECol As Integer)
        Dim oRange As New RangePosition(nSRow - 1, nSCol - 1, nERow - nSRow + 1, nECol - nSCol + 1)
        Dim oAction As New CreateAutoFilterAction(oRange)
        ReoGridControl.DoAction(oAction)
        columnFilter = oAction.AutoColumnFilter
    End Sub

    ''' <summary>
    ''' Only "A5" is handled, and any other format string does nothing. For A5, 0.026458333 is
    ''' 2.54/96, converting pixels at 96 DPI to centimetres. If the content ends above the target
    ''' height, the row after the last content row is stretched to fill the gap. For example, with
    ''' scaling 1 and top margin 1 the target is 13.87 cm. A content bottom of 378 px is 10.0 cm, so
    ''' that row gets about 3.87 / 0.026458333 ≈ 146 px.
    ''' </summary>
    Public Sub AdjustToFormat(ByVal cFormat As String)

        Select Case cFormat
            Case "A5"
                Dim oHeight As Double = (14.87 - CurWS.PrintSettings.Margins.Top) / CurWS.PrintSettings.PageScaling
                Dim oCell = CurWS.CreateAndGetCell(ReoGridControl.CurrentWorksheet.MaxContentRow, 0)

                Dim X2 As Double = (oCell.Top + oCell.Height) * 0.026458333
                X2 = (X2) / CurWS.PrintSettings.PageScaling
                If X2 < oHeight Then
                    ReoGridControl.CurrentWorksheet.RowHeaders(ReoGridControl.CurrentWorksheet.MaxContentRow + 1).Height = (oHeight - X2) / 0.026458333 / CurWS.PrintSettings.PageScaling
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Sets the control height to the bottom of the last row plus one pixel per row, e.g. 20 rows
    ''' ending at 400 px give 420.
    ''' </summary>
    Public Sub HeightControlToRow()
        ReoGridControl.Height = CurWS.RowHeaders(CurWS.RowCount - 1).Bottom + CurWS.RowCount

    End Sub

    Public Sub SetImage(ByVal cFile As String, ByVal nRow As Integer, ByVal nCol As Integer, Optional ByVal nRows As Integer = 0, Optional ByVal nCols As Integer = 0, Optional ByVal nHor As Integer = -1, Optional ByVal nVert As Integer = -1)

        Dim oImage As DrawingObject
        ' The image is copied into a new Bitmap and the loaded one is disposed at once, because
        ' Image.FromFile keeps its file open until the image is disposed.
        Dim B As Image = Image.FromFile(cFile)
        Dim Z As Image

        Z = New Bitmap(B)
        B.Dispose()
        oImage = New ImageObject(Z)
        Dim oCell = CurWS.CreateAndGetCell(nRow - 1, nCol - 1)
        oImage.Location = New unvell.ReoGrid.Graphics.Point(oCell.Left, oCell.Top)
        ' Codes 3, 6 and 7 are the same centre codes SetAlignMentRange uses. Centring runs before
        ' any resizing, so it uses the bitmap's own width, and Math.Max keeps the image from
        ' starting left of the cell.
        Select Case nHor
            Case 3, 6, 7 'centre
                oImage.Location = New unvell.ReoGrid.Graphics.Point(Math.Max(oCell.Left, (oCell.Left + oCell.Width / 2) - oImage.Width / 2), oCell.Top)
        End Select
        ' nRows = 0 keeps the bitmap's height. Otherwise the heights of nRows rows are added,
        ' starting with the anchor cell at index nRow-1. The loop covers the following indices
        ' nRow to nRow+nRows-2, so nRow 3 with nRows 3 adds indices 2, 3 and 4.
        If nRows <> 0 Then
            If nRows = 1 Then
                oImage.Height = oCell.Height
            Else
                Dim cHeight As Single
                cHeight = oCell.Height
                Dim i As Integer
                For i = nRow To nRow + nRows - 2
                    cHeight = cHeight + CurWS.CreateAndGetCell(i, nCol - 1).Height
                Next
                oImage.Height = cHeight
            End If
        End If

        ' Widths are added the same way across columns, but a single column gives the cell width
        ' minus one pixel.
        If nCols <> 0 Then
            If nCols = 1 Then
                oImage.Width = oCell.Width - 1
            Else
                Dim cWidht As Single
                cWidht = oCell.Width
                Dim i As Integer
                For i = nCol To nCol + nCols - 2
                    cWidht = cWidht + CurWS.CreateAndGetCell(nRow - 1, i).Width
                Next
                oImage.Width = cWidht
            End If
        End If
        CurWS.FloatingObjects.Add(oImage)

    End Sub

    ''' <summary>
    ''' Reuses the cell's RichText so successive calls add to the same cell. Empty data, or data of
    ''' any other exact type, starts a new RichText, and the caller's assignment to Cell.Data then
    ''' replaces the old value.
    ''' </summary>
    Private Function GetOrCreateRTF(ByVal oCell As Cell) As RichText
        Dim rtf As RichText
        If oCell.Data Is Nothing Then
            rtf = New RichText()
        Else
            If Not oCell.Data.GetType Is GetType(RichText) Then
                rtf = New RichText()
            Else
                rtf = DirectCast(oCell.Data, RichText)
            End If
        End If
        Return rtf
    End Function

    ''' <summary>
    ''' Adds italic text to the first cell of the selection. An empty font name or a size of 0 falls
    ''' back to that cell's current style. BoldRT and RegularRT work the same way with their own
    ''' runs.
    ''' </summary>
    Public Sub ItalicRT(ByVal cText As String, Optional ByVal cFontName As String = "", Optional ByVal nFontSize As Integer = 0)
        Dim Cell = CurWS.CreateAndGetCell(CurWS.SelectionRange.Row, CurWS.SelectionRange.Col)
        Dim Style = CurWS.GetCellStyles(CurWS.SelectionRange.StartPos)
        Dim rtf As RichText = GetOrCreateRTF(Cell)
        rtf.Italic(cText, IIf(String.IsNullOrEmpty(cFontName), Style.FontName, cFontName), IIf(nFontSize = 0, Style.FontSize, nFontSize))
        Cell.Data = rtf
    End Sub

    Public Sub BoldRT(ByVal cText As String, Optional ByVal cFontName As String = "", Optional ByVal nFontSize As Integer = 0)
        Dim Cell = CurWS.CreateAndGetCell(CurWS.SelectionRange.Row, CurWS.SelectionRange.Col)
        Dim Style = CurWS.GetCellStyles(CurWS.SelectionRange.StartPos)
        Dim rtf As RichText = GetOrCreateRTF(Cell)
        rtf.Bold(cText, IIf(String.IsNullOrEmpty(cFontName), Style.FontName, cFontName), IIf(nFontSize = 0, Style.FontSize, nFontSize))
        Cell.Data = rtf

    End Sub

    Public Sub RegularRT(ByVal cText As String, Optional ByVal cFontName As String = "", Optional ByVal nFontSize As Integer = 0)
        Dim Cell = CurWS.CreateAndGetCell(CurWS.SelectionRange.Row, CurWS.SelectionRange.Col)
        Dim rtf As RichText = GetOrCreateRTF(Cell)
        Dim Style = CurWS.GetCellStyles(CurWS.SelectionRange.StartPos)
        rtf.Regular(cText, IIf(String.IsNullOrEmpty(cFontName), Style.FontName, cFontName), IIf(nFontSize = 0, Style.FontSize, nFontSize))
        Cell.Data = rtf
    End Sub


    Public Sub SetFocus()
        Me.Focus()
    End Sub
    ''' <summary>
    ''' nCol1 is 1-based and nCols is a count. The removal goes through DoAction like CreateFilter.
    ''' </summary>
    Public Sub RemoveColumns(ByVal nCol1 As Integer, ByVal nCols As Integer)
        ReoGridControl.DoAction(New RemoveColumnsAction(nCol1 - 1, nCols))
    End Sub

    ''' <summary>
    ''' Passes the worksheet's four VR values straight to EventObj.OnDrawcell, in row, column, row,
    ''' column order.
    ''' </summary>
    Public Sub RaiseDrawCell()
        EventObj.OnDrawcell(CurWS.VRSRow, CurWS.VRSCol, CurWS.VRERow, CurWS.VRECol)

    End Sub

    ''' <summary>
    ''' nType 1 outlines rows and any other value outlines columns. nPos is passed on without the
    ''' 1-to-0 conversion other members apply, and only row outlines can be collapsed here.
    ''' </summary>
    Public Overloads Sub AddOutline(ByVal nType As Integer, ByVal nPos As Integer, ByVal nCount As Integer, Optional ByVal bCollapse As Boolean = False)
        If nType = 1 Then
            Dim oOL As Outline.ReoGridOutline
            oOL = CurWS.AddOutline(RowOrColumn.Row, nPos, nCount)
            If bCollapse Then
                oOL.Collapse()
            End If
        Else
            CurWS.AddOutline(RowOrColumn.Column, nPos, nCount)
        End If
    End Sub

    ''' <summary>
    ''' nSheet is used directly as a 0-based index into Worksheets, unlike the 1-based Sheet
    ''' property.
    ''' </summary>
    Public Overloads Sub AddOutline(ByVal nSheet As Integer, ByVal nType As Integer, ByVal nPos As Integer, ByVal nCount As Integer)
        If nType = 1 Then
            ReoGridControl.Worksheets.Item(nSheet).AddOutline(RowOrColumn.Row, nPos, nCount)
        Else
            ReoGridControl.Worksheets.Item(nSheet).AddOutline(RowOrColumn.Column, nPos, nCount)
        End If
    End Sub


    Public Sub DeleteRangeData(ByVal nRow As Integer, ByVal nCol As Integer)
        CurWS.DeleteRangeData(New RangePosition(nRow - 1, nCol - 1, 1, 1))
    End Sub

    ''' <summary>
    ''' nRow is 1-based, so the new rows are inserted at index nRow-1.
    ''' </summary>
    Public Sub InsertRows(ByVal nRow As Integer, ByVal nRows As Integer)
        CurWS.InsertRows(nRow - 1, nRows)
    End Sub

    ''' <summary>
    ''' Returns a clone, so editing it does not change the sheet until it is passed back to
    ''' SetPageSetup.
    ''' </summary>
    Public Function GetPageSetup() As Object
        Return CurWS.PrintSettings.Clone
    End Function

    Public Sub ScrollToRange(ByVal nRow1 As Integer, ByVal nCol1 As Integer, ByVal nRow2 As Integer, ByVal nCol2 As Integer)
        Dim oRange As New RangePosition(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1)
        CurWS.ScrollToRange(oRange)
    End Sub

    Public Sub ScrollToCell(ByVal nRow As Integer, ByVal nCol As Integer)
        CurWS.FocusPos = New CellPosition(nRow - 1, nCol - 1)
        CurWS.ScrollToCell(nRow - 1, nCol - 1)
    End Sub

    ''' <summary>
    ''' The argument is converted to PrintSettings on assignment, and an object of any other type
    ''' fails at run time.
    ''' </summary>
    Public Sub SetPageSetup(ByVal oPageSetup As Object)
        CurWS.PrintSettings = oPageSetup
    End Sub

    ''' <summary>
    ''' The title range covers rows nRow1..nRow2 in the first column only, e.g. 1 and 2 give
    ''' RangePosition(0, 0, 2, 1).
    ''' </summary>
    Public Sub SetPrintTitles(ByVal nRow1 As Integer, ByVal nRow2 As Integer)
        nRow1 = nRow1 - 1
        nRow2 = nRow2 - 1
        CurWS.PrintTitles = New RangePosition(nRow1, 0, nRow2 - nRow1 + 1, 1)
    End Sub

    Public Sub AddRowPageBreak(ByVal nRow As Integer)
        CurWS.RowPageBreaks.Add(nRow - 1)
    End Sub


    ''' <summary>
    ''' The dialog edits a clone, so Cancel leaves the sheet untouched. Its margins are rebuilt from
    ''' the underscore fields kept in step by the margin properties.
    ''' </summary>
    Public Sub PageSetupDlg()
        Dim dlg As PrintSettingDialog
        Dim ws As Worksheet
        dlg = New PrintSettingDialog()
        ws = ReoGridControl.CurrentWorksheet
        If ws.PrintSettings Is Nothing Then ws.PrintSettings = New PrintSettings()

        dlg.PrintSettings = ws.PrintSettings.Clone()
        dlg.PrintSettings.Margins = New PageMargins(dlg.PrintSettings.Margins._Top, dlg.PrintSettings.Margins._Bottom, dlg.PrintSettings.Margins._Left, dlg.PrintSettings.Margins._Right)
        ' On OK the settings are applied, pages are split again, page breaks are shown and the
        ' control is marked modified.
        If dlg.ShowDialog() = DialogResult.OK Then
            ws.PrintSettings = dlg.PrintSettings
            ws.AutoSplitPage()
            ws.EnableSettings(WorksheetSettings.View_ShowPageBreaks)
            Me.Modified = True
        End If

    End Sub

    ''' <summary>
    ''' Returns the print bounds through ByRef parameters, rounded by CInt, which rounds halves to
    ''' the nearest even number.
    ''' </summary>
    Public Sub GetPaperPrintBounds(ByRef nHeight As Integer, ByRef nWidht As Integer)
        Dim ps = CurWS.GetPaperPrintBounds

        nHeight = CInt(ps.Height)
        nWidht = CInt(ps.Width)
    End Sub

    ''' <summary>
    ''' Returns the freeze position exactly as ReoGrid stores it, with no 1-based conversion.
    ''' FixRowCol, FixRow and FixCol likewise pass their values unchanged.
    ''' </summary>
    Public Sub GetFixPos(ByRef nRow As Integer, ByRef nCol As Integer)
        Dim oPos = CurWS.FreezePos
        nRow = oPos.Row
        nCol = oPos.Col
    End Sub

    Public Overloads Sub FixRowCol(ByVal nRow As Integer, ByVal nCol As Integer)
        CurWS.FreezeToCell(nRow, nCol)
    End Sub

    Public Overloads Sub FixRow(ByVal nRow As Integer)
        CurWS.FreezeToCell(nRow, 0)
    End Sub

    ''' <summary>
    ''' Passes -1 as the row and the given column.
    ''' </summary>
    Public Overloads Sub FixCol(ByVal nCol As Integer)
        CurWS.FreezeToCell(-1, nCol)
    End Sub

    ''' <summary>
    ''' Sets the angle on the style of the selection's first cell only.
    ''' </summary>
    Public Sub SetRotate(ByVal nRotate As Integer)
        Dim oCell = CurWS.CreateAndGetCell(CurWS.SelectionRange.StartPos)
        oCell.Style.RotateAngle = nRotate
    End Sub

    ''' <summary>
    ''' 1 merges the selection and any other value unmerges it; SetMergeRange does the same for
    ''' explicit 1-based corners.
    ''' </summary>
    Public Sub SetMerge(ByVal nMerge As Integer)
        If nMerge = 1 Then
            CurWS.MergeRange(CurWS.SelectionRange)
        Else
            CurWS.UnmergeRange(CurWS.SelectionRange)
        End If
    End Sub

    Public Sub SetMergeRange(ByVal nMerge As Integer, ByVal nRow1 As Integer, ByVal nCol1 As Integer, ByVal nRow2 As Integer, ByVal nCol2 As Integer)
        If nMerge = 1 Then
            CurWS.MergeRange(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1)
        Else
            CurWS.UnmergeRange(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1)
        End If


    End Sub

    ''' <summary>
    ''' With the defaults every range argument is 1, so the style lands on cell A1 alone. Each code
    ''' of -1 leaves that part of the style unchanged.
    ''' </summary>
    Public Sub SetAlignMentRange(Optional ByVal nHor As Integer = -1, Optional ByVal nVert As Integer = -1, Optional ByVal nMerge As Integer = -1, Optional ByVal nRow1 As Integer = 1, Optional ByVal nCol1 As Integer = 1, Optional ByVal nRow2 As Integer = 1, Optional ByVal nCol2 As Integer = 1)
        Dim style As New WorksheetRangeStyle

        ' Horizontal codes: 1 general, 2 left, 3 and 6 centre, 4 right, 5 distributed indent, and
        ' 7 centre plus a merge of the range. This first block assigns Flag, and the later blocks
        ' OR their flags onto it.
        Select Case nHor
            Case 1
                style.Flag = PlainStyleFlag.HorizontalAlign
                style.HAlign = ReoGridHorAlign.General
            Case 2
                style.Flag = PlainStyleFlag.HorizontalAlign
                style.HAlign = ReoGridHorAlign.Left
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
                CurWS.MergeRange(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1)
        End Select
        ' Vertical codes: 1 top, 2 middle, 3 bottom.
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
        End Select
        ' 1 turns wrapping on and merges the range, and 0 turns wrapping off. Any merge happens
        ' before the combined style is applied once to the whole range.
        Select Case nMerge
            Case 1
                style.Flag = style.Flag Or PlainStyleFlag.TextWrap
                style.TextWrapMode = 1
                CurWS.MergeRange(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1)
            Case 0
                style.Flag = style.Flag Or PlainStyleFlag.TextWrap
                style.TextWrapMode = 0
        End Select

        CurWS.SetRangeStyles(nRow1 - 1, nCol1 - 1, nRow2 - nRow1 + 1, nCol2 - nCol1 + 1, style)

    End Sub

#End Region

End Class
