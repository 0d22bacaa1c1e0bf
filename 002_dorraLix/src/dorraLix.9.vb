' Part of a user control that hosts a ReoGrid spreadsheet and answers its toolbar and menu: the
' font size and rotation typed by the user are applied to the grid, and printing, an auto filter
' and saving can be started from here. The font size goes through the grid's DoAction as a
' range-style action. The rotation is written straight onto the focused cell's style. The filter
' made by the Filter item is kept in columnFilter so that the Clear Filter item can later detach
' that same object. The same source also holds small holder classes, a COM-visible event object
' and two cell types that carry a click command string.
Partial Public Class dorraLix
    Inherits System.Windows.Forms.UserControl


    Private Sub _SetFontSize()
        Dim oStyle = New unvell.ReoGrid.WorksheetRangeStyle()

        Dim fSize As Single = 8
        Single.TryParse(fontSizeToolStripComboBox.Text, fSize)

        ' The flag limits the style to the font size, so other style properties already on the
        ' selected cells are left as they are.
        oStyle.Flag = unvell.ReoGrid.PlainStyleFlag.FontSize
        ' Single.TryParse sets fSize to zero when the combo text is not a number, so the value
        ' assigned here is whatever the parse left.
        oStyle.FontSize = fSize

        ' The style is applied to the whole current selection as one grid action instead of being
        ' written cell by cell.
        ReoGridControl.DoAction(New unvell.ReoGrid.Actions.SetRangeStyleAction(ReoGridControl.CurrentWorksheet.SelectionRange, oStyle))
    End Sub
    Private Sub printToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printToolStripButton.Click
        Me.Print(True, False, "", 0, 0)
    End Sub

    Private Sub FilterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FilterToolStripMenuItem.Click
        ' The filter starts at the row in LastRowHeader, not at the selection's top, and keeps the
        ' selection's first column and column count. It covers five rows fewer than the selection.
        ' For example, with LastRowHeader 3 and a selection of 20 rows by 4 columns from column 2,
        ' it spans 15 rows and columns 2 to 5.
        Dim range = New unvell.ReoGrid.RangePosition(Me.LastRowHeader,
                                                  Me.CurWS.SelectionRange.Col,
                                                  Me.CurWS.SelectionRange.Rows - 5,
                                                  Me.CurWS.SelectionRange.Cols)
        Dim action = New unvell.ReoGrid.Actions.CreateAutoFilterAction(range)
        Me.ReoGridControl.DoAction(action)
        ' The filter object is kept so Clear Filter can detach it. A second Filter click replaces
        ' the reference, and the earlier filter is no longer reachable from here.
        Me.columnFilter = action.AutoColumnFilter
    End Sub

    Private Sub ClearFilterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearFilterToolStripMenuItem.Click
        ' When no filter was created, clearing does nothing. Setting the field to Nothing
        ' afterwards means a repeated click does not detach the same filter again.
        If Me.columnFilter IsNot Nothing Then
            Me.columnFilter.Detach()
            Me.columnFilter = Nothing
        End If
    End Sub

    Private Sub rotateToolStrip_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rotateToolStrip.Leave

        ' CreateAndGetCell makes an empty focused cell real so its style can take the angle. CInt
        ' throws on text that is not numeric and rounds a decimal value, so "12.5" becomes 12.
        Me.CurWS.CreateAndGetCell(ReoGridControl.CurrentWorksheet.FocusPos).Style.RotateAngle = CInt(rotateToolStrip.Text)
    End Sub

    ''' <summary>
    ''' Holds the visibility of the row and column headings as two separate flags.
    ''' </summary>
    Private Class sfSheetSettings
        Public ShowRowHeading As Boolean
        Public ShowColHeading As Boolean
    End Class

    Private Sub ToolStripButton1_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Me.SaveFile("C:\1.xlsx", True)
    End Sub
End Class
Class SheetPrp
    ' used to keep the together sheet instance and row starting header
    Public Property Sheet As unvell.ReoGrid.Worksheet
    Public Property RowHeader As Integer
    Public Sub New(ByVal oSheet As unvell.ReoGrid.Worksheet, ByVal nRowHeader As Integer)
        Sheet = oSheet
        RowHeader = nRowHeader
    End Sub
End Class

Class ListSelection
    ' used to keep together selection and color

    Public Property Selection As unvell.ReoGrid.RangePosition
    Public Property BackColor As Color

    Public Sub New(ByVal oSelection As unvell.ReoGrid.RangePosition, ByVal cBackColor As Color)
        Selection = oSelection
        BackColor = cBackColor
    End Sub
End Class
''' <summary>Object for managing events, synchronizing them during simple creation with reference</summary>
<System.Runtime.InteropServices.ComSourceInterfaces(GetType(IdorraLix))>
Public Class EventObj
    ''' <summary>
    ''' Event names and argument lists must stay in line with IdorraLix, the COM source interface
    ''' that COM clients bind to.
    ''' </summary>
    Public Delegate Sub delAfterCellEdit(ByVal nRow As Integer, ByVal nCol As Integer, ByVal NewData As String)
    Public Delegate Sub delAutoFitedColumnWidth(ByVal nCol As Integer)
    Public Delegate Sub delCellMouseDown(row As Integer, col As Integer)
    Public Delegate Sub delCellMouseUp(row As Integer, col As Integer, nButton As Integer)
    Public Delegate Sub delCheckBoxClick(row As Integer, col As Integer, cClickCommand As String)
    Public Delegate Sub delColumnsWidthChanged(ByVal nCol As Integer)
    Public Delegate Sub delControlSourceChanged()
    Public Delegate Sub delDrawCell(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer)
    Public Delegate Sub delKeyDown(ByVal nKeyAscii As Object)
    Public Delegate Sub delKeyPress(nKeyAscii As Object, nShiftAltCtrl As Object)
    Public Delegate Sub delRowsHeightChanged(ByVal nRow As Integer, ByVal nCount As Integer)
    Public Delegate Sub delSelChange()
    Public Delegate Sub delWorkSheetScrolled(ByVal OffsetX As Single, ByVal OffsetY As Single)

    ''' <summary>
    ''' Each event has a Friend On method, so only code in the same assembly can raise it. Raising
    ''' an event with no handler attached does nothing.
    ''' </summary>
    Public Event CellMouseDown As delCellMouseDown
    Friend Sub OnCellMouseDown(ByVal row As Integer, ByVal col As Integer)
        RaiseEvent CellMouseDown(row, col)
    End Sub

    Public Event DrawCell As delDrawCell
    Friend Sub OnDrawcell(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer)
        RaiseEvent DrawCell(StartRow, StartCol, EndRow, EndCol)
    End Sub

    Public Event CellMouseUp As delCellMouseUp
    Friend Sub OnCellMouseUp(ByVal row As Integer, ByVal col As Integer, ByVal nButton As Integer)
        RaiseEvent CellMouseUp(row, col, nButton)
    End Sub

    Public Event KeyPress As delKeyPress
    Friend Sub OnKeyPress(ByVal nKeyAscii As Object, ByVal nShiftAltCtrl As Object)
        RaiseEvent KeyPress(nKeyAscii, nShiftAltCtrl)
    End Sub

    Public Event KeyDown As delKeyDown
    Friend Sub OnKeyDown(ByVal nKeyAscii As Object)
        RaiseEvent KeyDown(nKeyAscii)
    End Sub

    Public Event SelChange As delSelChange
    Friend Sub OnSelChange()
        RaiseEvent SelChange()
    End Sub


    Public Event ControlSourceChanged As delControlSourceChanged
    Friend Sub OnControlSourceChanged()
        RaiseEvent ControlSourceChanged()
    End Sub

    Public Event CheckBoxClick As delCheckBoxClick
    Friend Sub OnCheckBoxClick(sender As unvell.ReoGrid.Cell)

        ' The cell body is converted to sfCellCheckBox. A body of another type throws
        ' InvalidCastException, and a missing body makes reading ClickCommand throw
        ' NullReferenceException.
        Dim oCell As sfCellCheckBox = sender.Body
        ' The command string stored on the clicked cell is passed to handlers together with the
        ' cell's row and column.
        RaiseEvent CheckBoxClick(sender.Row, sender.Column, oCell.ClickCommand)
    End Sub


    Public Event WorkSheetScrolled As delWorkSheetScrolled
    Friend Sub OnWorkSheetScrolled(ByVal OffsetX As Single, ByVal OffsetY As Single)
        RaiseEvent WorkSheetScrolled(OffsetX, OffsetY)
    End Sub

    Public Event ColumnsWidthChanged As delColumnsWidthChanged
    Friend Sub OnColumnsWidthChanged(ByVal nCol As Integer)
        RaiseEvent ColumnsWidthChanged(nCol)
    End Sub

    Public Event RowsHeightChanged As delRowsHeightChanged
    Friend Sub OnRowsHeightChanged(ByVal nRow As Integer, ByVal nCount As Integer)
        RaiseEvent RowsHeightChanged(nRow, nCount)
    End Sub

    Public Event AutoFitedColumnWidth As delAutoFitedColumnWidth
    Friend Sub OnAutoFitedColumnWidth(ByVal nCol As Integer)
        RaiseEvent AutoFitedColumnWidth(nCol)
    End Sub

    Public Event AfterCellEdit As delAfterCellEdit
    Friend Sub OnAfterCellEdit(ByVal nRow As Integer, ByVal nCol As Integer, ByVal NewData As String)
        RaiseEvent AfterCellEdit(nRow, nCol, NewData)
    End Sub
End Class
''' <summary>class used for allowing setting custom programming from VFP programmers</summary>
Public Class sfCellCheckBox
    Inherits unvell.ReoGrid.CellTypes.CheckBoxCell

    ''' <summary>
    ''' Per-cell command text. CheckBoxClick hands it to handlers unchanged, and it is Nothing until
    ''' it is set.
    ''' </summary>
    Private _ClickCommand As String
    Public Property ClickCommand() As String
        Get
            Return _ClickCommand
        End Get
        Set(value As String)
            _ClickCommand = value
        End Set
    End Property
End Class

''' <summary>class used for allowing setting custom programming from VFP programmers</summary>
Public Class sfImageButton
    Inherits unvell.ReoGrid.CellTypes.ImageButtonCell
    ''' <summary>
    ''' Per-cell command text with the same shape as the checkbox cell's, and it is Nothing until it
    ''' is set.
    ''' </summary>
    Private _ClickCommand As String
    Public Property ClickCommand() As String
        Get
            Return _ClickCommand
        End Get
        Set(value As String)
            _ClickCommand = value
        End Set
    End Property
End Class
