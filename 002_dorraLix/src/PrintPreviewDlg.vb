''' <summary>
''' Print preview window: PageUpDown picks the page (1-based) the preview shows first.
''' </summary>
Public Class PrintPreviewDlg
    Inherits Form

    Public WithEvents PageUpDown As New NumericUpDown With {.Dock = DockStyle.Top, .Minimum = 1}
    Public PrintPreviewControl As New PrintPreviewControl With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Print preview"
        Controls.Add(PrintPreviewControl)
        Controls.Add(PageUpDown)
    End Sub

    Private Sub PageUpDown_ValueChanged(sender As Object, e As EventArgs) Handles PageUpDown.ValueChanged
        PrintPreviewControl.StartPage = PageUpDown.Value - 1
    End Sub

End Class
