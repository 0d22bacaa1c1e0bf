''' <summary>
''' Plays the host: shows the dorraLix control in a form and prints each event it raises.
''' </summary>
Module Program

    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Dim oGrid As dorraLix.dorraLix = CreateObject("sfSpk.dorraLix")
        oGrid.Dock = DockStyle.Fill

        Dim oEvents = oGrid.EventObj
        AddHandler oEvents.CellMouseDown, Sub(nRow, nCol) Say("CellMouseDown", nRow, nCol)
        AddHandler oEvents.CellMouseUp, Sub(nRow, nCol, nButton) Say("CellMouseUp", nRow, nCol, nButton)
        AddHandler oEvents.KeyPress, Sub(nKey, nShift) Say("KeyPress", nKey, nShift)
        AddHandler oEvents.KeyDown, Sub(nKey) Say("KeyDown", nKey)
        AddHandler oEvents.SelChange, Sub() Say("SelChange")
        AddHandler oEvents.DrawCell, Sub(nRow1, nCol1, nRow2, nCol2) Say("DrawCell", nRow1, nCol1, nRow2, nCol2)
        AddHandler oEvents.ControlSourceChanged, Sub() Say("ControlSourceChanged")
        AddHandler oEvents.CheckBoxClick, Sub(nRow, nCol, cCommand) Say("CheckBoxClick", nRow, nCol, cCommand)
        AddHandler oEvents.WorkSheetScrolled, Sub(nX, nY) Say("WorkSheetScrolled", nX, nY)
        AddHandler oEvents.ColumnsWidthChanged, Sub(nCol) Say("ColumnsWidthChanged", nCol)
        AddHandler oEvents.RowsHeightChanged, Sub(nRow, nCount) Say("RowsHeightChanged", nRow, nCount)
        AddHandler oEvents.AutoFitedColumnWidth, Sub(nCol) Say("AutoFitedColumnWidth", nCol)
        AddHandler oEvents.AfterCellEdit, Sub(nRow, nCol, cData) Say("AfterCellEdit", nRow, nCol, cData)

        ' A little data, as a host would put in.
        oGrid.SetCellText(1, 1, "Item")
        oGrid.SetCellText(1, 2, "Amount")
        oGrid.SetCellText(2, 1, "Paper")
        oGrid.SetCellData(2, 2) = 12.5
        oGrid.SetFont("", 0, 1, 1, 1, 1, 2)
        oGrid.SetPattern(&HCCFFFF, 1, 1, 1, 2)
        oGrid.SetBorder(1, 1, 1, 1, 1, 1, 2, 2)
        oGrid.Formula(3, 2) = "round(B2*3, 0)"

        ' A check box, an image button, an image cell and a floating picture, from a small picture file.
        Dim cPng = IO.Path.Combine(IO.Path.GetTempPath(), "dorraLixExample.png")
        Using oBmp As New System.Drawing.Bitmap(24, 24)
            System.Drawing.Graphics.FromImage(oBmp).Clear(System.Drawing.Color.SteelBlue)
            oBmp.Save(cPng)
        End Using
        oGrid.SetCellCheckBox(4, 2, "check")
        oGrid.SetCellImageButton(5, 2, cPng, "button")
        oGrid.SetCellTypeImage(6, 2, cPng, 1)
        oGrid.SetImage(cPng, 8, 2, 3, 2)

        Dim oForm As New Form With {.Text = "dorraLix example", .Width = 1200, .Height = 800}
        oForm.Controls.Add(oGrid)
        ' The tool strips are laid out by their visibility, so they are turned on once the form shows.
        AddHandler oForm.Shown, Sub() oGrid.ShowGridProp = True
        Application.Run(oForm)
    End Sub

    Private Sub Say(ByVal cEvent As String, ByVal ParamArray aArgs() As Object)
        Console.WriteLine(cEvent & "(" & String.Join(", ", aArgs) & ")")
    End Sub

End Module
