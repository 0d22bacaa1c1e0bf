' A modal form that lets the user edit a ReoGrid PrintSettings object, which the caller must
' assign to the public field before the form loads. Load copies the settings into the controls.
' Orientation and paper size are written back to PrintSettings as soon as they change, as are
' results from the system page setup dialog. OK writes back the remaining fields. Margins are
' shown in millimetres but stored in inches, and paper dimensions are kept in inches.
Imports unvell.ReoGrid.Print
Imports System.Drawing.Printing

Public Class PrintSettingDialog
    Inherits System.Windows.Forms.Form

    Public PrintSettings As PrintSettings

    ''' <summary>
    ''' Opens the standard page setup dialog seeded from the current settings; on any result but OK,
    ''' PrintSettings is left untouched.
    ''' </summary>
    Private Sub btnPaperSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPaperSetup.Click
        Dim dialog As PageSetupDialog = New PageSetupDialog
        dialog.EnableMetric = True
        dialog.PageSettings = PrintSettings.CreateSystemPageSettings
        dialog.AllowMargins = True
        dialog.AllowPrinter = True
        dialog.AllowPaper = True
        If Not (dialog.ShowDialog = DialogResult.OK) Then
            Exit Sub
        End If
        PrintSettings.ApplySystemPageSettings(dialog.PageSettings)
        UpdatePaperInformation()
    End Sub

    Sub New()
        InitializeComponent()
        SetupUILanguage()
    End Sub

    Private Sub SetupUILanguage()
    End Sub

    Private Sub PrintSettingDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Selecting either scaling radio button here raises its CheckedChanged handler, which
        ' enables or disables the scale and fit-to boxes to match.
        With PrintSettings
            Me.numScale.Value = CDec((.PageScaling * 100))
            Me.rdoDownThenOver.Checked = (.PageOrder = PrintPageOrder.DownThenOver)
            Me.rdoOverThenDown.Checked = (.PageOrder = PrintPageOrder.OverThenDown)
            Me.chkShowMargins.Checked = .ShowMargins
            Me.chkPrintGridLines.Checked = .ShowGridLines
            ' Page numbering counts as on whenever any odd-page footer text exists, not just the
            ' text OK writes.
            Me.chkPageNumbering.Checked = Not String.IsNullOrEmpty(.oddFooter)
            Me.chkCenterVertically.Checked = .CenterVertically
            Me.chkCenterHorizontally.Checked = .CenterHorizontally
            ' A fitToPage of 0 means percentage scaling; any other value means fit-to-pages, and
            ' only then are the page counts loaded.
            If (.fitToPage = 0) Then
                Me.rbAdjustTo.Checked = True
            Else
                Me.rbFitTo.Checked = True
                Me.fitToHeight.Value = .fitToHeight
                Me.fitToWidth.Value = .fitToWidth
            End If
            If .Landscape Then
                Me.btnLandScape.Checked = True
            Else
                Me.btnPortain.Checked = True
            End If
            ' The list comes from the default printer's paper sizes; a size is preselected only if
            ' its name equals the stored paper name.
            Dim sysPS As System.Drawing.Printing.PrinterSettings = New System.Drawing.Printing.PrinterSettings()
            Dim pr As PaperSize
            For Each pr In sysPS.PaperSizes
                PaperSizes.Items.Add(pr)
                If pr.PaperName = .PaperName Then
                    PaperSizes.SelectedItem = pr
                End If
            Next
            PaperSizes.DisplayMember = "PaperName"
            ' Inches times 2.54 times 10 gives millimetres, rounded to whole numbers: 0.75 in
            ' becomes 19.05 and shows as 19.
            MarginBottom.Value = CDec(Math.Round(CDbl((.Margins.Bottom * 2.54 * 10))))
            MarginLeft.Value = CDec(Math.Round(CDbl((.Margins.Left * 2.54 * 10))))
            MarginRight.Value = CDec(Math.Round(CDbl((.Margins.Right * 2.54 * 10))))
            MarginTop.Value = CDec(Math.Round(CDbl((.Margins.Top * 2.54 * 10))))
            UpdatePaperInformation()
        End With
    End Sub

    Private Sub UpdatePaperInformation()
        Dim rl As [Boolean] = PrintSettings.Landscape
        Dim wid As Double = Math.Round(PrintSettings.PaperWidth, 2)
        Dim heig As Double = Math.Round(PrintSettings.PaperHeight, 2)
        ' Landscape shows width first; portrait shows height first. A portrait 8.5 by 11 paper
        ' shows "(11 x 8.5 ...)".
        txtPaperSize.Text = String.Format("({0} x {1} {2})", _
         IIf(rl, wid, heig), IIf(rl, heig, wid), unvell.ReoGrid.LangRes.LangResource.Inch)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        With PrintSettings
            ' The percent box maps to a factor: 100 becomes 1.0, 75 becomes 0.75.
            .PageScaling = CSng(Me.numScale.Value) / 100
            .PageOrder = IIf(Me.rdoDownThenOver.Checked, PrintPageOrder.DownThenOver, PrintPageOrder.OverThenDown)
            .ShowMargins = Me.chkShowMargins.Checked
            .ShowGridLines = Me.chkPrintGridLines.Checked
            ' Unchecking clears the footer entirely, so any other footer text loaded from the
            ' settings is lost.
            .oddFooter = CType(IIf(Me.chkPageNumbering.Checked, " & Cстор №&P", ""), String)
            .CenterHorizontally = Me.chkCenterHorizontally.Checked
            .CenterVertically = Me.chkCenterVertically.Checked
            ' Millimetres are turned back to inches and passed in top, bottom, left, right order.
            ' 19 mm returns as about 0.748 in, not the 0.75 that was loaded.
            .Margins = New PageMargins(CSng((CDbl(MarginTop.Value) / 2.54 / 10)), CSng((CDbl(MarginBottom.Value) / 2.54 / 10)), CSng((CDbl(MarginLeft.Value) / 2.54 / 10)), CSng((CDbl(MarginRight.Value) / 2.54 / 10)))
            If Me.rbFitTo.Checked Then
                .fitToPage = 1
                .fitToHeight = CUShort(Me.fitToHeight.Value)
                .fitToWidth = CUShort(Me.fitToWidth.Value)
            Else
                ' With percentage scaling, both page counts are reset to 1.
                .fitToPage = 0
                .fitToHeight = 1
                .fitToWidth = 1
            End If
        End With
    End Sub

    ''' <summary>
    ''' This handler also sets the other radio button, so unchecking rbAdjustTo checks rbFitTo.
    ''' rbFitTo's handler therefore needs to handle only its checked case.
    ''' </summary>
    Private Sub rbAdjustTo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAdjustTo.CheckedChanged
        If Me.rbAdjustTo.Checked Then
            Me.fitToHeight.Enabled = False
            Me.fitToWidth.Enabled = False
            Me.rbFitTo.Checked = False
            Me.numScale.Enabled = True
        Else
            Me.fitToHeight.Enabled = True
            Me.fitToWidth.Enabled = True
            Me.rbFitTo.Checked = True
            Me.numScale.Enabled = False
        End If
    End Sub

    Private Sub rbFitTo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFitTo.CheckedChanged
        If Me.rbFitTo.Checked Then
            Me.fitToHeight.Enabled = True
            Me.fitToWidth.Enabled = True
            Me.numScale.Enabled = False
        End If
    End Sub

    Private Sub btnPortain_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPortain.CheckedChanged
        ' Runs on every check change, checked or not, and writes straight into PrintSettings.
        PrintSettings.Landscape = False
        UpdatePaperInformation()
    End Sub

    Private Sub btnLandScape_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLandScape.CheckedChanged
        PrintSettings.Landscape = True
        UpdatePaperInformation()
    End Sub

    Private Sub PaperSizes_ValueMemberChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PaperSizes.SelectionChangeCommitted
        Dim ps As PaperSize = CType(PaperSizes.SelectedItem, PaperSize)
        PrintSettings.PaperName = ps.PaperName
        ' PaperSize reports hundredths of an inch, so 850 becomes 8.5 inches.
        PrintSettings.PaperWidth = CSng(ps.Width / 100)
        PrintSettings.PaperHeight = CSng(ps.Height / 100)
        UpdatePaperInformation()

    End Sub

    Private Sub MarginLeft_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginLeft.Enter
        ' Selects the whole displayed value on entry so that typing replaces it instead of
        ' appending.
        MarginLeft.Select(0, MarginLeft.Value.ToString().Length)

    End Sub

    Private Sub MarginRight_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginRight.Enter
        MarginRight.Select(0, MarginRight.Value.ToString().Length)
    End Sub

    Private Sub MarginTop_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginTop.Enter
        MarginTop.Select(0, MarginTop.Value.ToString().Length)
    End Sub

    Private Sub MarginBottom_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginBottom.Enter
        MarginBottom.Select(0, MarginBottom.Value.ToString().Length)
    End Sub
End Class
