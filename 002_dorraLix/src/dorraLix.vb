' Declares the fields of a partial WinForms UserControl that COM clients can reach through
' late-bound AutoDispatch under a ProgId. The fields are toolbar, menu and text-box controls, plus
' state for a ReoGrid spreadsheet control. Because the controls are declared WithEvents, methods
' with Handles clauses bind to their events whenever an instance is assigned.
Imports unvell.ReoGrid.objects.drawing
Imports unvell.ReoGrid.events
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.DataFormat
Imports unvell.ReoGrid.Interaction
Imports unvell.ReoGrid.Views
Imports unvell.ReoGrid.Programming
Imports unvell.ReoGrid.Programming.ecma262
Imports System.Drawing.Drawing2D

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<Global.System.Runtime.InteropServices.ComVisible(True)>
<Global.System.Runtime.InteropServices.ClassInterface(Global.System.Runtime.InteropServices.ClassInterfaceType.AutoDispatch)>
<Global.System.Runtime.InteropServices.ProgId("sfSpk.dorraLix")>
Partial Public Class dorraLix
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field reattaches its Handles-bound handlers when a new control is assigned,
    ''' so replacing the instance keeps event wiring intact.
    ''' </summary>
    Friend WithEvents patternToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents patternColorDlg As System.Windows.Forms.ColorDialog
    Friend WithEvents ToolStripClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents fontNameToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents createHeader As System.Windows.Forms.ToolStripButton
    Friend WithEvents oCellValue As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The row and column menus are separate strips, each with its own name, delete and add items
    ''' and a separator.
    ''' </summary>
    Friend WithEvents rowContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NameSecRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DelRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents colContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NameSecCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DelCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents printToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearFilterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is a ToolStripTextBox, so its value comes in as a String and must be parsed before use
    ''' as a number.
    ''' </summary>
    Friend WithEvents rotateToolStrip As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents oSBox As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' No New is given, so the list stays Nothing until assigned, and any Add or loop before that
    ''' throws NullReferenceException.
    ''' </summary>
    Private _ListWS As List(Of SheetPrp)

    Public _LastRowHeader As Integer
    ''' <summary>
    ''' This field holds a ReoGrid AutoColumnFilter reference and is Nothing until a filter is
    ''' created.
    ''' </summary>
    Private columnFilter As AutoColumnFilter
    'dimension
    Public _RowHeaderWidth As Integer
    'select row tag
    Public _RowTag As String
    Public _SelectionCount As Integer
    ''' <summary>
    ''' This reference is Nothing until assigned, so readers must check it first.
    ''' </summary>
    Public _PartGrid As unvell.ReoGrid.PartialGrid

    Public _IsChecked As Boolean
    'CellValue
    Public _isValidCell As Boolean

    'hide cell when delete
    Public _Cellhidden As Boolean
    'Property cell
    Public ReadOnly _CellWidth As Single
    ''' <summary>
    ''' ReadOnly fields can be set only in an initializer or a constructor, so with neither they
    ''' stay 0.0.
    ''' </summary>
    Public ReadOnly _CellLeftPosition As Single

    'hide Column when delete
    Public _Colhidden As Boolean
    Public _Rowhidden As Boolean

    'Print
    Public _PrintScale As Single

    'Wordwrap
    Public _WordWrap As Integer
    Public _FontColor As Integer
    Public _Formula_AutoUpdateReferenceCell As Boolean
    ''' <summary>
    ''' These two editing flags are Private, unlike the public flags around them, so outside callers
    ''' cannot set them directly.
    ''' </summary>
    Private _Edit_DragSelectionToFillSerial As Boolean
    Private _Edit_DragSelectionToMoveCells As Boolean
    Public _Behavior_ScrollToFocusCell As Boolean
    Public _Modified As Boolean

    'tagmargin
    Public _TopMargin As Single
    Public _LeftMargin As Single
    Public _RightMargin As Single
    Public _BottomMargin As Single

    'ShowGridProp
    ''' <summary>
    ''' These Boolean flags start as False until other code assigns them.
    ''' </summary>
    Public _View_ShowScrolls As Boolean
    Public _Formula_AutoFormat As Boolean
    Public _Formula_AutoPickingCellAddress As Boolean
    Public _ShowGridLines As Boolean
    Public _ShowRowHeading As Boolean
    Public _NumSheets As Integer
    Public _ShowColHeading As Boolean
    Public _EditReadOnly As Boolean
    Public _oCellValueVisible As Boolean
    Public _AutoFormatCell As Boolean
    'last row and col
    Public _LastRow As Integer
    Public _LastCol As Integer
    ''' <summary>
    ''' These public references to the grid and a text box are Nothing until assigned.
    ''' </summary>
    Public _RGrid As unvell.ReoGrid.ReoGridControl
    Public _SBox As TextBox
    ''' <summary>
    ''' Binds to the user32 SetParent function, which moves the child window under the new parent
    ''' and returns the previous parent's handle, or zero on failure.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer,
        ByVal hWndNewParent As Integer) As IntPtr


    ''' <summary>
    ''' These private sheet, size and position counters start at 0, so zero-based use points at the
    ''' first sheet, row and column.
    ''' </summary>
    Private _Sheet As Integer
    Private _RowCount As Integer
    Private _ColumnCount As Integer


    Private _ActiveRow As Integer
    Private _ActiveCol As Integer
    Private _Row As Integer
    Private _Col As Integer

    Private _sfVisible As Boolean
End Class
