Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Typed access to the images of My Project/Resources.resx; each read gives a new Bitmap.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("dorraLix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetImage(ByVal cName As String) As Bitmap
            Return CType(ResourceManager.GetObject(cName), Bitmap)
        End Function

        Friend ReadOnly Property AlignLayoutBottom() As Bitmap
            Get
                Return GetImage("AlignLayoutBottom")
            End Get
        End Property

        Friend ReadOnly Property AlignLayoutMiddle() As Bitmap
            Get
                Return GetImage("AlignLayoutMiddle")
            End Get
        End Property

        Friend ReadOnly Property AlignLayoutTop() As Bitmap
            Get
                Return GetImage("AlignLayoutTop")
            End Get
        End Property

        Friend ReadOnly Property AlignTableCellMiddleCenterHS() As Bitmap
            Get
                Return GetImage("AlignTableCellMiddleCenterHS")
            End Get
        End Property

        Friend ReadOnly Property AlignTableCellMiddleLeftJustHS() As Bitmap
            Get
                Return GetImage("AlignTableCellMiddleLeftJustHS")
            End Get
        End Property

        Friend ReadOnly Property AlignTableCellMiddleRightHS() As Bitmap
            Get
                Return GetImage("AlignTableCellMiddleRightHS")
            End Get
        End Property

        Friend ReadOnly Property all_bold() As Bitmap
            Get
                Return GetImage("all_bold")
            End Get
        End Property

        Friend ReadOnly Property all_dash() As Bitmap
            Get
                Return GetImage("all_dash")
            End Get
        End Property

        Friend ReadOnly Property all_dot() As Bitmap
            Get
                Return GetImage("all_dot")
            End Get
        End Property

        Friend ReadOnly Property all_solid() As Bitmap
            Get
                Return GetImage("all_solid")
            End Get
        End Property

        Friend ReadOnly Property bold() As Bitmap
            Get
                Return GetImage("bold")
            End Get
        End Property

        Friend ReadOnly Property bottom_line_bold() As Bitmap
            Get
                Return GetImage("bottom_line_bold")
            End Get
        End Property

        Friend ReadOnly Property bottom_line_dash() As Bitmap
            Get
                Return GetImage("bottom_line_dash")
            End Get
        End Property

        Friend ReadOnly Property bottom_line_dot() As Bitmap
            Get
                Return GetImage("bottom_line_dot")
            End Get
        End Property

        Friend ReadOnly Property bottom_line_solid() As Bitmap
            Get
                Return GetImage("bottom_line_solid")
            End Get
        End Property

        Friend ReadOnly Property cell_merge() As Bitmap
            Get
                Return GetImage("cell_merge")
            End Get
        End Property

        Friend ReadOnly Property cell_unmerge() As Bitmap
            Get
                Return GetImage("cell_unmerge")
            End Get
        End Property

        Friend ReadOnly Property Clear() As Bitmap
            Get
                Return GetImage("Clear")
            End Get
        End Property

        Friend ReadOnly Property CopyHS() As Bitmap
            Get
                Return GetImage("CopyHS")
            End Get
        End Property

        Friend ReadOnly Property CutHS() As Bitmap
            Get
                Return GetImage("CutHS")
            End Get
        End Property

        Friend ReadOnly Property Edit_RedoHS() As Bitmap
            Get
                Return GetImage("Edit_RedoHS")
            End Get
        End Property

        Friend ReadOnly Property Edit_UndoHS() As Bitmap
            Get
                Return GetImage("Edit_UndoHS")
            End Get
        End Property

        Friend ReadOnly Property font_larger() As Bitmap
            Get
                Return GetImage("font_larger")
            End Get
        End Property

        Friend ReadOnly Property font_smaller() As Bitmap
            Get
                Return GetImage("font_smaller")
            End Get
        End Property

        Friend ReadOnly Property FORMPRP() As Bitmap
            Get
                Return GetImage("FORMPRP")
            End Get
        End Property

        Friend ReadOnly Property inside_bold() As Bitmap
            Get
                Return GetImage("inside_bold")
            End Get
        End Property

        Friend ReadOnly Property inside_dash() As Bitmap
            Get
                Return GetImage("inside_dash")
            End Get
        End Property

        Friend ReadOnly Property inside_dot() As Bitmap
            Get
                Return GetImage("inside_dot")
            End Get
        End Property

        Friend ReadOnly Property inside_solid() As Bitmap
            Get
                Return GetImage("inside_solid")
            End Get
        End Property

        Friend ReadOnly Property italic() As Bitmap
            Get
                Return GetImage("italic")
            End Get
        End Property

        Friend ReadOnly Property left_line_bold() As Bitmap
            Get
                Return GetImage("left_line_bold")
            End Get
        End Property

        Friend ReadOnly Property left_line_dash() As Bitmap
            Get
                Return GetImage("left_line_dash")
            End Get
        End Property

        Friend ReadOnly Property left_line_dot() As Bitmap
            Get
                Return GetImage("left_line_dot")
            End Get
        End Property

        Friend ReadOnly Property left_line_solid() As Bitmap
            Get
                Return GetImage("left_line_solid")
            End Get
        End Property

        Friend ReadOnly Property left_right_blod() As Bitmap
            Get
                Return GetImage("left_right_blod")
            End Get
        End Property

        Friend ReadOnly Property left_right_dash() As Bitmap
            Get
                Return GetImage("left_right_dash")
            End Get
        End Property

        Friend ReadOnly Property left_right_dot() As Bitmap
            Get
                Return GetImage("left_right_dot")
            End Get
        End Property

        Friend ReadOnly Property left_right_solid() As Bitmap
            Get
                Return GetImage("left_right_solid")
            End Get
        End Property

        Friend ReadOnly Property none_border() As Bitmap
            Get
                Return GetImage("none_border")
            End Get
        End Property

        Friend ReadOnly Property openHS() As Bitmap
            Get
                Return GetImage("openHS")
            End Get
        End Property

        Friend ReadOnly Property outline_bold() As Bitmap
            Get
                Return GetImage("outline_bold")
            End Get
        End Property

        Friend ReadOnly Property outline_dash() As Bitmap
            Get
                Return GetImage("outline_dash")
            End Get
        End Property

        Friend ReadOnly Property outline_dot() As Bitmap
            Get
                Return GetImage("outline_dot")
            End Get
        End Property

        Friend ReadOnly Property outline_solid() As Bitmap
            Get
                Return GetImage("outline_solid")
            End Get
        End Property

        Friend ReadOnly Property PageWidthHS() As Bitmap
            Get
                Return GetImage("PageWidthHS")
            End Get
        End Property

        Friend ReadOnly Property PasteHS() As Bitmap
            Get
                Return GetImage("PasteHS")
            End Get
        End Property

        Friend ReadOnly Property PRINT() As Bitmap
            Get
                Return GetImage("PRINT")
            End Get
        End Property

        Friend ReadOnly Property PrintPreviewHS() As Bitmap
            Get
                Return GetImage("PrintPreviewHS")
            End Get
        End Property

        Friend ReadOnly Property right_line_bold() As Bitmap
            Get
                Return GetImage("right_line_bold")
            End Get
        End Property

        Friend ReadOnly Property right_line_dash() As Bitmap
            Get
                Return GetImage("right_line_dash")
            End Get
        End Property

        Friend ReadOnly Property right_line_dot() As Bitmap
            Get
                Return GetImage("right_line_dot")
            End Get
        End Property

        Friend ReadOnly Property right_line_solid() As Bitmap
            Get
                Return GetImage("right_line_solid")
            End Get
        End Property

        Friend ReadOnly Property saveHS() As Bitmap
            Get
                Return GetImage("saveHS")
            End Get
        End Property

        Friend ReadOnly Property ShowGridlines2HS() As Bitmap
            Get
                Return GetImage("ShowGridlines2HS")
            End Get
        End Property

        Friend ReadOnly Property strikethrough() As Bitmap
            Get
                Return GetImage("strikethrough")
            End Get
        End Property

        Friend ReadOnly Property style_brush() As Bitmap
            Get
                Return GetImage("style_brush")
            End Get
        End Property

        Friend ReadOnly Property textwrap() As Bitmap
            Get
                Return GetImage("textwrap")
            End Get
        End Property

        Friend ReadOnly Property top_bottom_bold() As Bitmap
            Get
                Return GetImage("top_bottom_bold")
            End Get
        End Property

        Friend ReadOnly Property top_bottom_dash() As Bitmap
            Get
                Return GetImage("top_bottom_dash")
            End Get
        End Property

        Friend ReadOnly Property top_bottom_dot() As Bitmap
            Get
                Return GetImage("top_bottom_dot")
            End Get
        End Property

        Friend ReadOnly Property top_bottom_solid() As Bitmap
            Get
                Return GetImage("top_bottom_solid")
            End Get
        End Property

        Friend ReadOnly Property top_line_bold() As Bitmap
            Get
                Return GetImage("top_line_bold")
            End Get
        End Property

        Friend ReadOnly Property top_line_dash() As Bitmap
            Get
                Return GetImage("top_line_dash")
            End Get
        End Property

        Friend ReadOnly Property top_line_dot() As Bitmap
            Get
                Return GetImage("top_line_dot")
            End Get
        End Property

        Friend ReadOnly Property top_line_solid() As Bitmap
            Get
                Return GetImage("top_line_solid")
            End Get
        End Property

        Friend ReadOnly Property underlinee() As Bitmap
            Get
                Return GetImage("underlinee")
            End Get
        End Property

    End Module

End Namespace
