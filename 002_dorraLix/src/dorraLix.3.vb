' Exposes per-sheet settings of the embedded ReoGrid control as public properties. Most of them
' act on the current worksheet held in CurWS and take 1-based row and column numbers, which they
' turn into ReoGrid's 0-based indices by subtracting one. The row-header count per sheet is kept
' in _ListWS as SheetPrp entries matched to a sheet by Equals. The header width is applied to
' every worksheet at once.
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports unvell.ReoGrid
Imports unvell.ReoGrid.CellTypes
Imports unvell.ReoGrid.Events

Partial Public Class dorraLix
    Inherits UserControl

#Region "Declarations"

    Private WithEvents underlineToolStripButton As ToolStripButton
    Private WithEvents strikethroughToolStripButton As ToolStripButton
    Private WithEvents toolStripSeparator3 As ToolStripSeparator
    Private WithEvents textWrapToolStripButton As ToolStripButton
    Private WithEvents toolStripSeparator13 As ToolStripSeparator
    Private WithEvents textAlignLeftToolStripButton As ToolStripButton
    Private WithEvents textAlignCenterToolStripButton As ToolStripButton
    Private WithEvents textAlignRightToolStripButton As ToolStripButton
    Private WithEvents distributedIndentToolStripButton As ToolStripButton
    Private WithEvents toolStripSeparator7 As ToolStripSeparator
    Private WithEvents textAlignTopToolStripButton As ToolStripButton
    Private WithEvents textAlignMiddleToolStripButton As ToolStripButton
    Private WithEvents textAlignBottomToolStripButton As ToolStripButton
    Private WithEvents toolStripSeparator12 As ToolStripSeparator
    Private WithEvents formatCellStripDropDownButton As ToolStripComboBox

#End Region

    ' Custom property; stores the number of cells initialized as column header.
    Public Property LastRowHeader() As Integer
        Get
            ' With no list yet created, the count reads as zero rather than failing.
            If _ListWS Is Nothing Then
                Return 0
            Else

                Dim indx = _ListWS.FindIndex(Function(o As SheetPrp) o.Sheet.Equals(CurWS))

                ' A sheet that was never registered through the setter also yields zero.
                If indx = -1 Then
                    Return 0
                Else
                    Return _ListWS.Item(indx).RowHeader
                End If


            End If
        End Get

        Set(value As Integer)

            ' The list is created lazily on the first write, so the getter's Nothing check covers
            ' reads made before any write.
            If _ListWS Is Nothing Then
                _ListWS = New List(Of SheetPrp)
            End If

            ' An entry is added for the current sheet only when none exists yet.
            If _ListWS.FindIndex(Function(o As SheetPrp) o.Sheet.Equals(CurWS)) = -1 Then
                _ListWS.Add(New SheetPrp(CurWS, value))
            End If

        End Set

    End Property

    Public Property RowHeaderWidth() As Integer
        Get
            ' Only the current sheet is read, while the setter below writes every sheet.
            Return CurWS.RowHeaderWidth
        End Get
        Set(value As Integer)
            For I = 0 To ReoGridControl.Worksheets.Count - 1
                ReoGridControl.Worksheets.Item(I).RowHeaderWidth = value
            Next
        End Set
    End Property

    Default Public Property RowTag(ByVal nRow As Integer) As String
        Get
            ' The row number is 1-based, so RowTag(1) reads the tag of header index 0.
            Dim oTag = CurWS.RowHeaders.Item(nRow - 1).Tag

            ' A missing tag reads as an empty string, so callers never receive Nothing.
            If oTag Is Nothing Then Return ""

            Return oTag.ToString()
        End Get
        Set(value As String)
            CurWS.RowHeaders.Item(nRow - 1).Tag = value
        End Set
    End Property

    Public ReadOnly Property SelectionCount() As Integer
        Get
            ' The array counts as empty when its first slot holds Nothing. Otherwise the whole
            ' array length is reported, so a three-slot array with a filled first slot gives 3.
            Return IIf(_aSelection(0) Is Nothing = True, 0, _aSelection.Length)
        End Get
    End Property

    Public Property PartGrid() As PartialGrid
        Get
            Return _PartGrid
        End Get
        Set(value As PartialGrid)
            _PartGrid = value
        End Set
    End Property

    Public Property IsChecked(nRow As Integer, nCol As Integer) As Boolean
        Get
            ' The cell body must be an sfCellCheckBox. Any other body makes DirectCast throw.
            Dim odCheck = DirectCast(CurWS.CreateAndGetCell(nRow - 1, nCol - 1).Body, sfCellCheckBox)
            Return odCheck.IsChecked
        End Get
        Set(value As Boolean)
            Dim odCheck = DirectCast(CurWS.CreateAndGetCell(nRow - 1, nCol - 1).Body, sfCellCheckBox)
            odCheck.IsChecked = value
        End Set
    End Property

    Public ReadOnly Property isValidCell(nRow As Integer, nCol As Integer) As Boolean
        Get


            ' The cell comes from CreateAndGetCell, which returns the cell and creates it when it
            ' does not exist yet.
            Dim oCell = CurWS.CreateAndGetCell(nRow - 1, nCol - 1)


            Return oCell IsNot Nothing


        End Get
    End Property

    Public ReadOnly Property Cellhidden(ByVal nRow As Integer, ByVal nCol As Integer) As Boolean
        Get
            Dim oCell = CurWS.CreateAndGetCell(nRow - 1, nCol - 1)
            ' Hidden is the negation of ReoGrid's IsVisible flag for the cell.
            Return Not (oCell.IsVisible)
        End Get
    End Property

    Public ReadOnly Property CellWidth(ByVal nRow As Integer, ByVal nCol As Integer) As Single
        Get
            Dim oCell = CurWS.CreateAndGetCell(nRow - 1, nCol - 1)
            ' Width and Left come from the cell as ReoGrid lays it out on the sheet.
            Return oCell.Width
        End Get
    End Property

    Public ReadOnly Property CellLeftPosition(ByVal nRow As Integer, ByVal nCol As Integer) As Single
        Get
            Dim oCell = CurWS.CreateAndGetCell(nRow - 1, nCol - 1)
            Return oCell.Left
        End Get
    End Property

#Region "Columns Hidding"

    Public Property Colhidden(ByVal nCol As Integer) As Boolean
        Get
            Return Not (CurWS.IsColumnVisible(nCol - 1))
        End Get
        Set(value As Boolean)
            ' Exactly one column is hidden or shown, so setting Colhidden(3) to True hides 0-based
            ' column 2.
            If value Then
                CurWS.HideColumns(nCol - 1, 1)
            Else
                CurWS.ShowColumns(nCol - 1, 1)
            End If
        End Set
    End Property

    Public Property Rowhidden(ByVal nRow As Integer) As Boolean
        Get
            Return Not (CurWS.IsRowVisible(nRow - 1))
        End Get
        Set(value As Boolean)
            ' Rows follow the same one-at-a-time, 1-based rule as columns.
            If value Then
                CurWS.HideRows(nRow - 1, 1)
            Else
                CurWS.ShowRows(nRow - 1, 1)
            End If
        End Set
    End Property

#End Region

    Public Property PrintScale() As Single
        Get
            ' ReoGrid stores scaling as a fraction, and this property exposes it as a percentage,
            ' so 1.5 reads as 150.
            Return CurWS.PrintSettings.PageScaling * 100
        End Get
        Set(value As Single)
            ' Dividing by 100 reverses the getter, so a value of 75 is stored as 0.75.
            CurWS.PrintSettings.PageScaling = value / 100
        End Set
    End Property

#Region "Custome property"


#End Region

End Class
