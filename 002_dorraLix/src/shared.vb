' Declares two late-bound COM dispatch interfaces. IdorraLix lists grid event callbacks for mouse,
' keys, selection, drawing, scrolling, resizing, check boxes and cell edits. IsfBackGroundWork has
' a single DoWork callback.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface IdorraLix
    ''' <summary>
    ''' Late-bound callers invoke members by these DispId numbers, so changing one breaks existing
    ''' clients even if the name stays the same.
    ''' </summary>
    <DispId(1)> _
    Sub CellMouseDown(ByVal row As Integer, ByVal col As Integer)

    <DispId(2)> _
    Sub CellMouseUp(ByVal row As Integer, ByVal col As Integer, ByVal nButton As Integer)

    ''' <summary>
    ''' The key arguments are Object so that a COM caller can pass any variant type.
    ''' </summary>
    <DispId(3)> _
    Sub KeyPress(ByVal nKeyAscii As Object, ByVal nShiftAltCtrl As Object)


    <DispId(5)> _
    Sub SelChange()


    <DispId(6)> _
    Sub DrawCell(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer)

    <DispId(7)> _
    Sub ControlSourceChanged()

    <DispId(8)> _
    Sub KeyDown(ByVal nKeyAscii As Object)

    <DispId(9)> _
    Sub CheckBoxClick(ByVal row As Integer, ByVal col As Integer, ByVal cClickFormula As String)

    <DispId(10)> _
    Sub WorksheetScrolled(ByVal OffsetX As Single, ByVal OffsetY As Single)

    <DispId(11)> _
    Sub ColumnsWidthChanged(ByVal nCol As Integer)

    <DispId(12)> _
    Sub RowsHeightChanged(ByVal nRow As Integer, ByVal nCount As Integer)

    <DispId(13)> _
    Sub AutoFitedColumnWidth(ByVal nCol As Integer)

    <DispId(14)> _
    Sub AfterCellEdit(ByVal nRow As Integer, ByVal nCol As Integer, ByVal NewData As String)

End Interface

<ComVisible(True)> _
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface IsfBackGroundWork
    ''' <summary>
    ''' DispIds are scoped to each interface, so DoWork can reuse 1 without clashing with
    ''' CellMouseDown.
    ''' </summary>
    <DispId(1)> _
    Sub DoWork()
End Interface
