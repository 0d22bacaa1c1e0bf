' Extends the ReoGrid image cell with a ClickCommand string that callers can store and read back;
' nothing in this class acts on it.
Imports unvell.ReoGrid

Public Class sfImageCell
    Inherits unvell.ReoGrid.CellTypes.ImageCell

    Private _ClickCommand As String

    Public Property ClickCommand() As String
        Get
            Return _ClickCommand
        End Get
        Set(ByVal value As String)
            _ClickCommand = value
        End Set
    End Property

End Class
