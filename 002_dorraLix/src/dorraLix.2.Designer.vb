Partial Class dorraLix
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ReoGridControl As unvell.ReoGrid.ReoGridControl
#Region "Tool toolGridProp"
    Private WithEvents toolGridProp As System.Windows.Forms.ToolStrip
    Private WithEvents printSetToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents loadToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents saveToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents printPreviewToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents copyToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents cutToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents pasteToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents styleBrushToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents toolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents undoToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents redoToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents toolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents outlineSolidToolStripButton As System.Windows.Forms.ToolStripSplitButton
    Private WithEvents solidOutlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents boldOutlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents dottedOutlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents dashedOutlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents insideSolidToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Private WithEvents insideSolidToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents insideBoldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents insideDottedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents insideDashedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents allSolidToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Private WithEvents allSolidToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents allBoldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents allDottedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents allDashedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents clearBordersToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents topBottomSolidToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Private WithEvents topBottomSolidToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents topBottomBoldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents topBottomDotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents topBottomDashToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents leftRightSolidToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Private WithEvents leftRightSolidToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region


    Private WithEvents backgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
