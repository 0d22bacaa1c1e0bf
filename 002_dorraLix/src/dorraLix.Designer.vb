Imports System.ComponentModel
Partial Class dorraLix
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dorraLix))
        Me.toolGridProp = New System.Windows.Forms.ToolStrip()
        Me.printSetToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.loadToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.saveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.printPreviewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.printToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.copyToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.cutToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.pasteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.styleBrushToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.undoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.redoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.outlineSolidToolStripButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.solidOutlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.boldOutlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dottedOutlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dashedOutlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.insideSolidToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.insideSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.insideBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.insideDottedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.insideDashedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.allSolidToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.allSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.allBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.allDottedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.allDashedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.clearBordersToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.topBottomSolidToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.topBottomSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.topBottomBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.topBottomDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.topBottomDashToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.leftRightSolidToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.leftRightSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.leftRightBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.leftRightDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.leftRightDashToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.topSolidToolStripButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.topSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.topBlodToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.topDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.topDashToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bottomToolStripButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.bottomSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bottomBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bottomDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bottomDashToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.leftSolidToolStripButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.leftSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.leftBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.leftDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.leftDashToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.rightSolidToolStripButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.rightSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.rightBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.rightDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.rightDashToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.slashRightSolidToolStripButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.slashRightSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.slashRightBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.slashRightDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.slashRightDashToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.slashLeftSolidToolStripButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.slashLeftSolidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.slashLeftBoldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.slashLeftDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.slashLeftDashToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cellMergeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.unmergeRangeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.patternToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripClear = New System.Windows.Forms.ToolStripButton()
        Me.createHeader = New System.Windows.Forms.ToolStripButton()
        Me.fontToolStrip = New System.Windows.Forms.ToolStrip()
        Me.fontNameToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.fontSizeToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.enlargeFontToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.fontSmallerToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.boldToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.italicToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.underlineToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.strikethroughToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.textWrapToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.textAlignLeftToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.textAlignCenterToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.textAlignRightToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.distributedIndentToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.textAlignTopToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.textAlignMiddleToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.textAlignBottomToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.rotateToolStrip = New System.Windows.Forms.ToolStripTextBox()
        Me.toolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.formatCellStripDropDownButton = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.oCellValue = New System.Windows.Forms.TextBox()
        Me.patternColorDlg = New System.Windows.Forms.ColorDialog()
        Me.colContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NameSecCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.DelCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearFilterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.rowContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NameSecRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.DelRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.backgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.oSBox = New System.Windows.Forms.TextBox()
        Me.ReoGridControl = New unvell.ReoGrid.ReoGridControl()
        Me.toolGridProp.SuspendLayout()
        Me.fontToolStrip.SuspendLayout()
        Me.colContextMenuStrip.SuspendLayout()
        Me.rowContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolGridProp
        '
        Me.toolGridProp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.printSetToolStripButton, Me.loadToolStripButton, Me.saveToolStripButton, Me.printPreviewToolStripButton, Me.printToolStripButton, Me.toolStripSeparator4, Me.copyToolStripButton, Me.cutToolStripButton, Me.pasteToolStripButton, Me.styleBrushToolStripButton, Me.toolStripSeparator10, Me.undoToolStripButton, Me.redoToolStripButton, Me.toolStripSeparator11, Me.outlineSolidToolStripButton, Me.insideSolidToolStripSplitButton, Me.allSolidToolStripSplitButton, Me.clearBordersToolStripButton, Me.toolStripSeparator2, Me.topBottomSolidToolStripSplitButton, Me.leftRightSolidToolStripSplitButton, Me.toolStripSeparator9, Me.topSolidToolStripButton, Me.bottomToolStripButton, Me.leftSolidToolStripButton, Me.rightSolidToolStripButton, Me.toolStripSeparator8, Me.slashRightSolidToolStripButton, Me.slashLeftSolidToolStripButton, Me.toolStripSeparator1, Me.cellMergeToolStripButton, Me.unmergeRangeToolStripButton, Me.toolStripSeparator5, Me.patternToolStripButton, Me.ToolStripClear, Me.createHeader})
        resources.ApplyResources(Me.toolGridProp, "toolGridProp")
        Me.toolGridProp.Name = "toolGridProp"
        '
        'printSetToolStripButton
        '
        Me.printSetToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.printSetToolStripButton.Image = My.Resources.Resources.FORMPRP
        resources.ApplyResources(Me.printSetToolStripButton, "printSetToolStripButton")
        Me.printSetToolStripButton.Name = "printSetToolStripButton"
        '
        'loadToolStripButton
        '
        Me.loadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.loadToolStripButton.Image = My.Resources.Resources.openHS
        resources.ApplyResources(Me.loadToolStripButton, "loadToolStripButton")
        Me.loadToolStripButton.Name = "loadToolStripButton"
        '
        'saveToolStripButton
        '
        Me.saveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.saveToolStripButton.Image = My.Resources.Resources.saveHS
        resources.ApplyResources(Me.saveToolStripButton, "saveToolStripButton")
        Me.saveToolStripButton.Name = "saveToolStripButton"
        '
        'printPreviewToolStripButton
        '
        Me.printPreviewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.printPreviewToolStripButton.Image = My.Resources.Resources.PrintPreviewHS
        resources.ApplyResources(Me.printPreviewToolStripButton, "printPreviewToolStripButton")
        Me.printPreviewToolStripButton.Name = "printPreviewToolStripButton"
        '
        'printToolStripButton
        '
        Me.printToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.printToolStripButton.Image = My.Resources.Resources.PRINT
        resources.ApplyResources(Me.printToolStripButton, "printToolStripButton")
        Me.printToolStripButton.Name = "printToolStripButton"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        resources.ApplyResources(Me.toolStripSeparator4, "toolStripSeparator4")
        '
        'copyToolStripButton
        '
        Me.copyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.copyToolStripButton.Image = My.Resources.Resources.CopyHS
        resources.ApplyResources(Me.copyToolStripButton, "copyToolStripButton")
        Me.copyToolStripButton.Name = "copyToolStripButton"
        '
        'cutToolStripButton
        '
        Me.cutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cutToolStripButton.Image = My.Resources.Resources.CutHS
        resources.ApplyResources(Me.cutToolStripButton, "cutToolStripButton")
        Me.cutToolStripButton.Name = "cutToolStripButton"
        '
        'pasteToolStripButton
        '
        Me.pasteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.pasteToolStripButton.Image = My.Resources.Resources.PasteHS
        resources.ApplyResources(Me.pasteToolStripButton, "pasteToolStripButton")
        Me.pasteToolStripButton.Name = "pasteToolStripButton"
        '
        'styleBrushToolStripButton
        '
        Me.styleBrushToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.styleBrushToolStripButton, "styleBrushToolStripButton")
        Me.styleBrushToolStripButton.Name = "styleBrushToolStripButton"
        '
        'toolStripSeparator10
        '
        Me.toolStripSeparator10.Name = "toolStripSeparator10"
        resources.ApplyResources(Me.toolStripSeparator10, "toolStripSeparator10")
        '
        'undoToolStripButton
        '
        Me.undoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.undoToolStripButton, "undoToolStripButton")
        Me.undoToolStripButton.Image = My.Resources.Resources.Edit_UndoHS
        Me.undoToolStripButton.Name = "undoToolStripButton"
        '
        'redoToolStripButton
        '
        Me.redoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.redoToolStripButton, "redoToolStripButton")
        Me.redoToolStripButton.Image = My.Resources.Resources.Edit_RedoHS
        Me.redoToolStripButton.Name = "redoToolStripButton"
        '
        'toolStripSeparator11
        '
        Me.toolStripSeparator11.Name = "toolStripSeparator11"
        resources.ApplyResources(Me.toolStripSeparator11, "toolStripSeparator11")
        '
        'outlineSolidToolStripButton
        '
        Me.outlineSolidToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.outlineSolidToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.solidOutlineToolStripMenuItem, Me.boldOutlineToolStripMenuItem, Me.dottedOutlineToolStripMenuItem, Me.dashedOutlineToolStripMenuItem})
        Me.outlineSolidToolStripButton.Image = My.Resources.Resources.outline_solid
        resources.ApplyResources(Me.outlineSolidToolStripButton, "outlineSolidToolStripButton")
        Me.outlineSolidToolStripButton.Name = "outlineSolidToolStripButton"
        '
        'solidOutlineToolStripMenuItem
        '
        Me.solidOutlineToolStripMenuItem.Image = My.Resources.Resources.outline_solid
        Me.solidOutlineToolStripMenuItem.Name = "solidOutlineToolStripMenuItem"
        resources.ApplyResources(Me.solidOutlineToolStripMenuItem, "solidOutlineToolStripMenuItem")
        '
        'boldOutlineToolStripMenuItem
        '
        Me.boldOutlineToolStripMenuItem.Image = My.Resources.Resources.outline_bold
        Me.boldOutlineToolStripMenuItem.Name = "boldOutlineToolStripMenuItem"
        resources.ApplyResources(Me.boldOutlineToolStripMenuItem, "boldOutlineToolStripMenuItem")
        '
        'dottedOutlineToolStripMenuItem
        '
        Me.dottedOutlineToolStripMenuItem.Image = My.Resources.Resources.outline_dot
        Me.dottedOutlineToolStripMenuItem.Name = "dottedOutlineToolStripMenuItem"
        resources.ApplyResources(Me.dottedOutlineToolStripMenuItem, "dottedOutlineToolStripMenuItem")
        '
        'dashedOutlineToolStripMenuItem
        '
        Me.dashedOutlineToolStripMenuItem.Image = My.Resources.Resources.outline_dash
        Me.dashedOutlineToolStripMenuItem.Name = "dashedOutlineToolStripMenuItem"
        resources.ApplyResources(Me.dashedOutlineToolStripMenuItem, "dashedOutlineToolStripMenuItem")
        '
        'insideSolidToolStripSplitButton
        '
        Me.insideSolidToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.insideSolidToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.insideSolidToolStripMenuItem, Me.insideBoldToolStripMenuItem, Me.insideDottedToolStripMenuItem, Me.insideDashedToolStripMenuItem})
        Me.insideSolidToolStripSplitButton.Image = My.Resources.Resources.inside_solid
        resources.ApplyResources(Me.insideSolidToolStripSplitButton, "insideSolidToolStripSplitButton")
        Me.insideSolidToolStripSplitButton.Name = "insideSolidToolStripSplitButton"
        '
        'insideSolidToolStripMenuItem
        '
        Me.insideSolidToolStripMenuItem.Image = My.Resources.Resources.inside_solid
        Me.insideSolidToolStripMenuItem.Name = "insideSolidToolStripMenuItem"
        resources.ApplyResources(Me.insideSolidToolStripMenuItem, "insideSolidToolStripMenuItem")
        '
        'insideBoldToolStripMenuItem
        '
        Me.insideBoldToolStripMenuItem.Image = My.Resources.Resources.inside_bold
        Me.insideBoldToolStripMenuItem.Name = "insideBoldToolStripMenuItem"
        resources.ApplyResources(Me.insideBoldToolStripMenuItem, "insideBoldToolStripMenuItem")
        '
        'insideDottedToolStripMenuItem
        '
        Me.insideDottedToolStripMenuItem.Image = My.Resources.Resources.inside_dot
        Me.insideDottedToolStripMenuItem.Name = "insideDottedToolStripMenuItem"
        resources.ApplyResources(Me.insideDottedToolStripMenuItem, "insideDottedToolStripMenuItem")
        '
        'insideDashedToolStripMenuItem
        '
        Me.insideDashedToolStripMenuItem.Image = My.Resources.Resources.inside_dash
        Me.insideDashedToolStripMenuItem.Name = "insideDashedToolStripMenuItem"
        resources.ApplyResources(Me.insideDashedToolStripMenuItem, "insideDashedToolStripMenuItem")
        '
        'allSolidToolStripSplitButton
        '
        Me.allSolidToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.allSolidToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.allSolidToolStripMenuItem, Me.allBoldToolStripMenuItem, Me.allDottedToolStripMenuItem, Me.allDashedToolStripMenuItem})
        Me.allSolidToolStripSplitButton.Image = My.Resources.Resources.all_solid
        resources.ApplyResources(Me.allSolidToolStripSplitButton, "allSolidToolStripSplitButton")
        Me.allSolidToolStripSplitButton.Name = "allSolidToolStripSplitButton"
        '
        'allSolidToolStripMenuItem
        '
        Me.allSolidToolStripMenuItem.Image = My.Resources.Resources.all_solid
        Me.allSolidToolStripMenuItem.Name = "allSolidToolStripMenuItem"
        resources.ApplyResources(Me.allSolidToolStripMenuItem, "allSolidToolStripMenuItem")
        '
        'allBoldToolStripMenuItem
        '
        Me.allBoldToolStripMenuItem.Image = My.Resources.Resources.all_bold
        Me.allBoldToolStripMenuItem.Name = "allBoldToolStripMenuItem"
        resources.ApplyResources(Me.allBoldToolStripMenuItem, "allBoldToolStripMenuItem")
        '
        'allDottedToolStripMenuItem
        '
        Me.allDottedToolStripMenuItem.Image = My.Resources.Resources.all_dot
        Me.allDottedToolStripMenuItem.Name = "allDottedToolStripMenuItem"
        resources.ApplyResources(Me.allDottedToolStripMenuItem, "allDottedToolStripMenuItem")
        '
        'allDashedToolStripMenuItem
        '
        Me.allDashedToolStripMenuItem.Image = My.Resources.Resources.all_dash
        Me.allDashedToolStripMenuItem.Name = "allDashedToolStripMenuItem"
        resources.ApplyResources(Me.allDashedToolStripMenuItem, "allDashedToolStripMenuItem")
        '
        'clearBordersToolStripButton
        '
        Me.clearBordersToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.clearBordersToolStripButton.Image = My.Resources.Resources.none_border
        resources.ApplyResources(Me.clearBordersToolStripButton, "clearBordersToolStripButton")
        Me.clearBordersToolStripButton.Name = "clearBordersToolStripButton"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        resources.ApplyResources(Me.toolStripSeparator2, "toolStripSeparator2")
        '
        'topBottomSolidToolStripSplitButton
        '
        Me.topBottomSolidToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.topBottomSolidToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.topBottomSolidToolStripMenuItem, Me.topBottomBoldToolStripMenuItem, Me.topBottomDotToolStripMenuItem, Me.topBottomDashToolStripMenuItem})
        Me.topBottomSolidToolStripSplitButton.Image = My.Resources.Resources.top_bottom_solid
        resources.ApplyResources(Me.topBottomSolidToolStripSplitButton, "topBottomSolidToolStripSplitButton")
        Me.topBottomSolidToolStripSplitButton.Name = "topBottomSolidToolStripSplitButton"
        '
        'topBottomSolidToolStripMenuItem
        '
        Me.topBottomSolidToolStripMenuItem.Image = My.Resources.Resources.top_bottom_solid
        Me.topBottomSolidToolStripMenuItem.Name = "topBottomSolidToolStripMenuItem"
        resources.ApplyResources(Me.topBottomSolidToolStripMenuItem, "topBottomSolidToolStripMenuItem")
        '
        'topBottomBoldToolStripMenuItem
        '
        Me.topBottomBoldToolStripMenuItem.Image = My.Resources.Resources.top_bottom_bold
        Me.topBottomBoldToolStripMenuItem.Name = "topBottomBoldToolStripMenuItem"
        resources.ApplyResources(Me.topBottomBoldToolStripMenuItem, "topBottomBoldToolStripMenuItem")
        '
        'topBottomDotToolStripMenuItem
        '
        Me.topBottomDotToolStripMenuItem.Image = My.Resources.Resources.top_bottom_dot
        Me.topBottomDotToolStripMenuItem.Name = "topBottomDotToolStripMenuItem"
        resources.ApplyResources(Me.topBottomDotToolStripMenuItem, "topBottomDotToolStripMenuItem")
        '
        'topBottomDashToolStripMenuItem
        '
        Me.topBottomDashToolStripMenuItem.Image = My.Resources.Resources.top_bottom_dash
        Me.topBottomDashToolStripMenuItem.Name = "topBottomDashToolStripMenuItem"
        resources.ApplyResources(Me.topBottomDashToolStripMenuItem, "topBottomDashToolStripMenuItem")
        '
        'leftRightSolidToolStripSplitButton
        '
        Me.leftRightSolidToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.leftRightSolidToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.leftRightSolidToolStripMenuItem, Me.leftRightBoldToolStripMenuItem, Me.leftRightDotToolStripMenuItem, Me.leftRightDashToolStripMenuItem})
        Me.leftRightSolidToolStripSplitButton.Image = My.Resources.Resources.left_right_solid
        resources.ApplyResources(Me.leftRightSolidToolStripSplitButton, "leftRightSolidToolStripSplitButton")
        Me.leftRightSolidToolStripSplitButton.Name = "leftRightSolidToolStripSplitButton"
        '
        'leftRightSolidToolStripMenuItem
        '
        Me.leftRightSolidToolStripMenuItem.Image = My.Resources.Resources.left_right_solid
        Me.leftRightSolidToolStripMenuItem.Name = "leftRightSolidToolStripMenuItem"
        resources.ApplyResources(Me.leftRightSolidToolStripMenuItem, "leftRightSolidToolStripMenuItem")
        '
        'leftRightBoldToolStripMenuItem
        '
        Me.leftRightBoldToolStripMenuItem.Image = My.Resources.Resources.left_right_blod
        Me.leftRightBoldToolStripMenuItem.Name = "leftRightBoldToolStripMenuItem"
        resources.ApplyResources(Me.leftRightBoldToolStripMenuItem, "leftRightBoldToolStripMenuItem")
        '
        'leftRightDotToolStripMenuItem
        '
        Me.leftRightDotToolStripMenuItem.Image = My.Resources.Resources.left_right_dot
        Me.leftRightDotToolStripMenuItem.Name = "leftRightDotToolStripMenuItem"
        resources.ApplyResources(Me.leftRightDotToolStripMenuItem, "leftRightDotToolStripMenuItem")
        '
        'leftRightDashToolStripMenuItem
        '
        Me.leftRightDashToolStripMenuItem.Image = My.Resources.Resources.left_right_dash
        Me.leftRightDashToolStripMenuItem.Name = "leftRightDashToolStripMenuItem"
        resources.ApplyResources(Me.leftRightDashToolStripMenuItem, "leftRightDashToolStripMenuItem")
        '
        'toolStripSeparator9
        '
        Me.toolStripSeparator9.Name = "toolStripSeparator9"
        resources.ApplyResources(Me.toolStripSeparator9, "toolStripSeparator9")
        '
        'topSolidToolStripButton
        '
        Me.topSolidToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.topSolidToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.topSolidToolStripMenuItem, Me.topBlodToolStripMenuItem, Me.topDotToolStripMenuItem, Me.topDashToolStripMenuItem})
        Me.topSolidToolStripButton.Image = My.Resources.Resources.top_line_solid
        resources.ApplyResources(Me.topSolidToolStripButton, "topSolidToolStripButton")
        Me.topSolidToolStripButton.Name = "topSolidToolStripButton"
        '
        'topSolidToolStripMenuItem
        '
        Me.topSolidToolStripMenuItem.Image = My.Resources.Resources.top_line_solid
        Me.topSolidToolStripMenuItem.Name = "topSolidToolStripMenuItem"
        resources.ApplyResources(Me.topSolidToolStripMenuItem, "topSolidToolStripMenuItem")
        '
        'topBlodToolStripMenuItem
        '
        Me.topBlodToolStripMenuItem.Image = My.Resources.Resources.top_line_bold
        Me.topBlodToolStripMenuItem.Name = "topBlodToolStripMenuItem"
        resources.ApplyResources(Me.topBlodToolStripMenuItem, "topBlodToolStripMenuItem")
        '
        'topDotToolStripMenuItem
        '
        Me.topDotToolStripMenuItem.Image = My.Resources.Resources.top_line_dot
        Me.topDotToolStripMenuItem.Name = "topDotToolStripMenuItem"
        resources.ApplyResources(Me.topDotToolStripMenuItem, "topDotToolStripMenuItem")
        '
        'topDashToolStripMenuItem
        '
        Me.topDashToolStripMenuItem.Image = My.Resources.Resources.top_line_dash
        Me.topDashToolStripMenuItem.Name = "topDashToolStripMenuItem"
        resources.ApplyResources(Me.topDashToolStripMenuItem, "topDashToolStripMenuItem")
        '
        'bottomToolStripButton
        '
        Me.bottomToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bottomToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bottomSolidToolStripMenuItem, Me.bottomBoldToolStripMenuItem, Me.bottomDotToolStripMenuItem, Me.bottomDashToolStripMenuItem})
        Me.bottomToolStripButton.Image = My.Resources.Resources.bottom_line_solid
        resources.ApplyResources(Me.bottomToolStripButton, "bottomToolStripButton")
        Me.bottomToolStripButton.Name = "bottomToolStripButton"
        '
        'bottomSolidToolStripMenuItem
        '
        Me.bottomSolidToolStripMenuItem.Image = My.Resources.Resources.bottom_line_solid
        Me.bottomSolidToolStripMenuItem.Name = "bottomSolidToolStripMenuItem"
        resources.ApplyResources(Me.bottomSolidToolStripMenuItem, "bottomSolidToolStripMenuItem")
        '
        'bottomBoldToolStripMenuItem
        '
        Me.bottomBoldToolStripMenuItem.Image = My.Resources.Resources.bottom_line_bold
        Me.bottomBoldToolStripMenuItem.Name = "bottomBoldToolStripMenuItem"
        resources.ApplyResources(Me.bottomBoldToolStripMenuItem, "bottomBoldToolStripMenuItem")
        '
        'bottomDotToolStripMenuItem
        '
        Me.bottomDotToolStripMenuItem.Image = My.Resources.Resources.bottom_line_dot
        Me.bottomDotToolStripMenuItem.Name = "bottomDotToolStripMenuItem"
        resources.ApplyResources(Me.bottomDotToolStripMenuItem, "bottomDotToolStripMenuItem")
        '
        'bottomDashToolStripMenuItem
        '
        Me.bottomDashToolStripMenuItem.Image = My.Resources.Resources.bottom_line_dash
        Me.bottomDashToolStripMenuItem.Name = "bottomDashToolStripMenuItem"
        resources.ApplyResources(Me.bottomDashToolStripMenuItem, "bottomDashToolStripMenuItem")
        '
        'leftSolidToolStripButton
        '
        Me.leftSolidToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.leftSolidToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.leftSolidToolStripMenuItem, Me.leftBoldToolStripMenuItem, Me.leftDotToolStripMenuItem, Me.leftDashToolStripMenuItem})
        Me.leftSolidToolStripButton.Image = My.Resources.Resources.left_line_solid
        resources.ApplyResources(Me.leftSolidToolStripButton, "leftSolidToolStripButton")
        Me.leftSolidToolStripButton.Name = "leftSolidToolStripButton"
        '
        'leftSolidToolStripMenuItem
        '
        Me.leftSolidToolStripMenuItem.Image = My.Resources.Resources.left_line_solid
        Me.leftSolidToolStripMenuItem.Name = "leftSolidToolStripMenuItem"
        resources.ApplyResources(Me.leftSolidToolStripMenuItem, "leftSolidToolStripMenuItem")
        '
        'leftBoldToolStripMenuItem
        '
        Me.leftBoldToolStripMenuItem.Image = My.Resources.Resources.left_line_bold
        Me.leftBoldToolStripMenuItem.Name = "leftBoldToolStripMenuItem"
        resources.ApplyResources(Me.leftBoldToolStripMenuItem, "leftBoldToolStripMenuItem")
        '
        'leftDotToolStripMenuItem
        '
        Me.leftDotToolStripMenuItem.Image = My.Resources.Resources.left_line_dot
        Me.leftDotToolStripMenuItem.Name = "leftDotToolStripMenuItem"
        resources.ApplyResources(Me.leftDotToolStripMenuItem, "leftDotToolStripMenuItem")
        '
        'leftDashToolStripMenuItem
        '
        Me.leftDashToolStripMenuItem.Image = My.Resources.Resources.left_line_dash
        Me.leftDashToolStripMenuItem.Name = "leftDashToolStripMenuItem"
        resources.ApplyResources(Me.leftDashToolStripMenuItem, "leftDashToolStripMenuItem")
        '
        'rightSolidToolStripButton
        '
        Me.rightSolidToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.rightSolidToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.rightSolidToolStripMenuItem, Me.rightBoldToolStripMenuItem, Me.rightDotToolStripMenuItem, Me.rightDashToolStripMenuItem})
        Me.rightSolidToolStripButton.Image = My.Resources.Resources.right_line_solid
        resources.ApplyResources(Me.rightSolidToolStripButton, "rightSolidToolStripButton")
        Me.rightSolidToolStripButton.Name = "rightSolidToolStripButton"
        '
        'rightSolidToolStripMenuItem
        '
        Me.rightSolidToolStripMenuItem.Image = My.Resources.Resources.right_line_solid
        Me.rightSolidToolStripMenuItem.Name = "rightSolidToolStripMenuItem"
        resources.ApplyResources(Me.rightSolidToolStripMenuItem, "rightSolidToolStripMenuItem")
        '
        'rightBoldToolStripMenuItem
        '
        Me.rightBoldToolStripMenuItem.Image = My.Resources.Resources.right_line_bold
        Me.rightBoldToolStripMenuItem.Name = "rightBoldToolStripMenuItem"
        resources.ApplyResources(Me.rightBoldToolStripMenuItem, "rightBoldToolStripMenuItem")
        '
        'rightDotToolStripMenuItem
        '
        Me.rightDotToolStripMenuItem.Image = My.Resources.Resources.right_line_dot
        Me.rightDotToolStripMenuItem.Name = "rightDotToolStripMenuItem"
        resources.ApplyResources(Me.rightDotToolStripMenuItem, "rightDotToolStripMenuItem")
        '
        'rightDashToolStripMenuItem
        '
        Me.rightDashToolStripMenuItem.Image = My.Resources.Resources.right_line_dash
        Me.rightDashToolStripMenuItem.Name = "rightDashToolStripMenuItem"
        resources.ApplyResources(Me.rightDashToolStripMenuItem, "rightDashToolStripMenuItem")
        '
        'toolStripSeparator8
        '
        Me.toolStripSeparator8.Name = "toolStripSeparator8"
        resources.ApplyResources(Me.toolStripSeparator8, "toolStripSeparator8")
        '
        'slashRightSolidToolStripButton
        '
        Me.slashRightSolidToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.slashRightSolidToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slashRightSolidToolStripMenuItem, Me.slashRightBoldToolStripMenuItem, Me.slashRightDotToolStripMenuItem, Me.slashRightDashToolStripMenuItem})
        resources.ApplyResources(Me.slashRightSolidToolStripButton, "slashRightSolidToolStripButton")
        Me.slashRightSolidToolStripButton.Name = "slashRightSolidToolStripButton"
        '
        'slashRightSolidToolStripMenuItem
        '
        Me.slashRightSolidToolStripMenuItem.Name = "slashRightSolidToolStripMenuItem"
        resources.ApplyResources(Me.slashRightSolidToolStripMenuItem, "slashRightSolidToolStripMenuItem")
        '
        'slashRightBoldToolStripMenuItem
        '
        Me.slashRightBoldToolStripMenuItem.Name = "slashRightBoldToolStripMenuItem"
        resources.ApplyResources(Me.slashRightBoldToolStripMenuItem, "slashRightBoldToolStripMenuItem")
        '
        'slashRightDotToolStripMenuItem
        '
        Me.slashRightDotToolStripMenuItem.Name = "slashRightDotToolStripMenuItem"
        resources.ApplyResources(Me.slashRightDotToolStripMenuItem, "slashRightDotToolStripMenuItem")
        '
        'slashRightDashToolStripMenuItem
        '
        Me.slashRightDashToolStripMenuItem.Name = "slashRightDashToolStripMenuItem"
        resources.ApplyResources(Me.slashRightDashToolStripMenuItem, "slashRightDashToolStripMenuItem")
        '
        'slashLeftSolidToolStripButton
        '
        Me.slashLeftSolidToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.slashLeftSolidToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slashLeftSolidToolStripMenuItem, Me.slashLeftBoldToolStripMenuItem, Me.slashLeftDotToolStripMenuItem, Me.slashLeftDashToolStripMenuItem})
        resources.ApplyResources(Me.slashLeftSolidToolStripButton, "slashLeftSolidToolStripButton")
        Me.slashLeftSolidToolStripButton.Name = "slashLeftSolidToolStripButton"
        '
        'slashLeftSolidToolStripMenuItem
        '
        Me.slashLeftSolidToolStripMenuItem.Name = "slashLeftSolidToolStripMenuItem"
        resources.ApplyResources(Me.slashLeftSolidToolStripMenuItem, "slashLeftSolidToolStripMenuItem")
        '
        'slashLeftBoldToolStripMenuItem
        '
        Me.slashLeftBoldToolStripMenuItem.Name = "slashLeftBoldToolStripMenuItem"
        resources.ApplyResources(Me.slashLeftBoldToolStripMenuItem, "slashLeftBoldToolStripMenuItem")
        '
        'slashLeftDotToolStripMenuItem
        '
        Me.slashLeftDotToolStripMenuItem.Name = "slashLeftDotToolStripMenuItem"
        resources.ApplyResources(Me.slashLeftDotToolStripMenuItem, "slashLeftDotToolStripMenuItem")
        '
        'slashLeftDashToolStripMenuItem
        '
        Me.slashLeftDashToolStripMenuItem.Name = "slashLeftDashToolStripMenuItem"
        resources.ApplyResources(Me.slashLeftDashToolStripMenuItem, "slashLeftDashToolStripMenuItem")
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        resources.ApplyResources(Me.toolStripSeparator1, "toolStripSeparator1")
        '
        'cellMergeToolStripButton
        '
        Me.cellMergeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cellMergeToolStripButton.Image = My.Resources.Resources.cell_merge
        resources.ApplyResources(Me.cellMergeToolStripButton, "cellMergeToolStripButton")
        Me.cellMergeToolStripButton.Name = "cellMergeToolStripButton"
        '
        'unmergeRangeToolStripButton
        '
        Me.unmergeRangeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.unmergeRangeToolStripButton.Image = My.Resources.Resources.cell_unmerge
        resources.ApplyResources(Me.unmergeRangeToolStripButton, "unmergeRangeToolStripButton")
        Me.unmergeRangeToolStripButton.Name = "unmergeRangeToolStripButton"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        resources.ApplyResources(Me.toolStripSeparator5, "toolStripSeparator5")
        '
        'patternToolStripButton
        '
        Me.patternToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.patternToolStripButton.Image = My.Resources.Resources.style_brush
        resources.ApplyResources(Me.patternToolStripButton, "patternToolStripButton")
        Me.patternToolStripButton.Name = "patternToolStripButton"
        '
        'ToolStripClear
        '
        Me.ToolStripClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripClear.Image = My.Resources.Resources.Clear
        resources.ApplyResources(Me.ToolStripClear, "ToolStripClear")
        Me.ToolStripClear.Name = "ToolStripClear"
        '
        'createHeader
        '
        Me.createHeader.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.createHeader.Image = My.Resources.Resources.ShowGridlines2HS
        resources.ApplyResources(Me.createHeader, "createHeader")
        Me.createHeader.Name = "createHeader"
        '
        'fontToolStrip
        '
        Me.fontToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fontNameToolStripComboBox, Me.fontSizeToolStripComboBox, Me.enlargeFontToolStripButton, Me.fontSmallerToolStripButton, Me.boldToolStripButton, Me.italicToolStripButton, Me.underlineToolStripButton, Me.strikethroughToolStripButton, Me.toolStripSeparator3, Me.textWrapToolStripButton, Me.toolStripSeparator13, Me.textAlignLeftToolStripButton, Me.textAlignCenterToolStripButton, Me.textAlignRightToolStripButton, Me.distributedIndentToolStripButton, Me.toolStripSeparator7, Me.textAlignTopToolStripButton, Me.textAlignMiddleToolStripButton, Me.textAlignBottomToolStripButton, Me.rotateToolStrip, Me.toolStripSeparator12, Me.formatCellStripDropDownButton, Me.ToolStripButton1})
        resources.ApplyResources(Me.fontToolStrip, "fontToolStrip")
        Me.fontToolStrip.Name = "fontToolStrip"
        '
        'fontNameToolStripComboBox
        '
        Me.fontNameToolStripComboBox.Name = "fontNameToolStripComboBox"
        resources.ApplyResources(Me.fontNameToolStripComboBox, "fontNameToolStripComboBox")
        '
        'fontSizeToolStripComboBox
        '
        resources.ApplyResources(Me.fontSizeToolStripComboBox, "fontSizeToolStripComboBox")
        Me.fontSizeToolStripComboBox.Name = "fontSizeToolStripComboBox"
        '
        'enlargeFontToolStripButton
        '
        Me.enlargeFontToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.enlargeFontToolStripButton.Image = My.Resources.Resources.font_larger
        resources.ApplyResources(Me.enlargeFontToolStripButton, "enlargeFontToolStripButton")
        Me.enlargeFontToolStripButton.Name = "enlargeFontToolStripButton"
        '
        'fontSmallerToolStripButton
        '
        Me.fontSmallerToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.fontSmallerToolStripButton.Image = My.Resources.Resources.font_smaller
        resources.ApplyResources(Me.fontSmallerToolStripButton, "fontSmallerToolStripButton")
        Me.fontSmallerToolStripButton.Name = "fontSmallerToolStripButton"
        '
        'boldToolStripButton
        '
        Me.boldToolStripButton.CheckOnClick = True
        Me.boldToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.boldToolStripButton.Image = My.Resources.Resources.bold
        resources.ApplyResources(Me.boldToolStripButton, "boldToolStripButton")
        Me.boldToolStripButton.Margin = New System.Windows.Forms.Padding(2, 1, 0, 2)
        Me.boldToolStripButton.Name = "boldToolStripButton"
        '
        'italicToolStripButton
        '
        Me.italicToolStripButton.CheckOnClick = True
        Me.italicToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.italicToolStripButton.Image = My.Resources.Resources.italic
        resources.ApplyResources(Me.italicToolStripButton, "italicToolStripButton")
        Me.italicToolStripButton.Name = "italicToolStripButton"
        '
        'underlineToolStripButton
        '
        Me.underlineToolStripButton.CheckOnClick = True
        Me.underlineToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.underlineToolStripButton.Image = My.Resources.Resources.underlinee
        resources.ApplyResources(Me.underlineToolStripButton, "underlineToolStripButton")
        Me.underlineToolStripButton.Name = "underlineToolStripButton"
        '
        'strikethroughToolStripButton
        '
        Me.strikethroughToolStripButton.CheckOnClick = True
        Me.strikethroughToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.strikethroughToolStripButton.Image = My.Resources.Resources.strikethrough
        resources.ApplyResources(Me.strikethroughToolStripButton, "strikethroughToolStripButton")
        Me.strikethroughToolStripButton.Name = "strikethroughToolStripButton"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        resources.ApplyResources(Me.toolStripSeparator3, "toolStripSeparator3")
        '
        'textWrapToolStripButton
        '
        Me.textWrapToolStripButton.CheckOnClick = True
        Me.textWrapToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.textWrapToolStripButton.Image = My.Resources.Resources.textwrap
        resources.ApplyResources(Me.textWrapToolStripButton, "textWrapToolStripButton")
        Me.textWrapToolStripButton.Name = "textWrapToolStripButton"
        '
        'toolStripSeparator13
        '
        Me.toolStripSeparator13.Name = "toolStripSeparator13"
        resources.ApplyResources(Me.toolStripSeparator13, "toolStripSeparator13")
        '
        'textAlignLeftToolStripButton
        '
        Me.textAlignLeftToolStripButton.CheckOnClick = True
        Me.textAlignLeftToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.textAlignLeftToolStripButton.Image = My.Resources.Resources.AlignTableCellMiddleLeftJustHS
        resources.ApplyResources(Me.textAlignLeftToolStripButton, "textAlignLeftToolStripButton")
        Me.textAlignLeftToolStripButton.Name = "textAlignLeftToolStripButton"
        '
        'textAlignCenterToolStripButton
        '
        Me.textAlignCenterToolStripButton.CheckOnClick = True
        Me.textAlignCenterToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.textAlignCenterToolStripButton.Image = My.Resources.Resources.AlignTableCellMiddleCenterHS
        resources.ApplyResources(Me.textAlignCenterToolStripButton, "textAlignCenterToolStripButton")
        Me.textAlignCenterToolStripButton.Name = "textAlignCenterToolStripButton"
        '
        'textAlignRightToolStripButton
        '
        Me.textAlignRightToolStripButton.CheckOnClick = True
        Me.textAlignRightToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.textAlignRightToolStripButton.Image = My.Resources.Resources.AlignTableCellMiddleRightHS
        resources.ApplyResources(Me.textAlignRightToolStripButton, "textAlignRightToolStripButton")
        Me.textAlignRightToolStripButton.Name = "textAlignRightToolStripButton"
        '
        'distributedIndentToolStripButton
        '
        Me.distributedIndentToolStripButton.CheckOnClick = True
        Me.distributedIndentToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.distributedIndentToolStripButton.Image = My.Resources.Resources.PageWidthHS
        resources.ApplyResources(Me.distributedIndentToolStripButton, "distributedIndentToolStripButton")
        Me.distributedIndentToolStripButton.Name = "distributedIndentToolStripButton"
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        resources.ApplyResources(Me.toolStripSeparator7, "toolStripSeparator7")
        '
        'textAlignTopToolStripButton
        '
        Me.textAlignTopToolStripButton.CheckOnClick = True
        Me.textAlignTopToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.textAlignTopToolStripButton.Image = My.Resources.Resources.AlignLayoutTop
        resources.ApplyResources(Me.textAlignTopToolStripButton, "textAlignTopToolStripButton")
        Me.textAlignTopToolStripButton.Name = "textAlignTopToolStripButton"
        '
        'textAlignMiddleToolStripButton
        '
        Me.textAlignMiddleToolStripButton.CheckOnClick = True
        Me.textAlignMiddleToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.textAlignMiddleToolStripButton.Image = My.Resources.Resources.AlignLayoutMiddle
        resources.ApplyResources(Me.textAlignMiddleToolStripButton, "textAlignMiddleToolStripButton")
        Me.textAlignMiddleToolStripButton.Name = "textAlignMiddleToolStripButton"
        '
        'textAlignBottomToolStripButton
        '
        Me.textAlignBottomToolStripButton.CheckOnClick = True
        Me.textAlignBottomToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.textAlignBottomToolStripButton.Image = My.Resources.Resources.AlignLayoutBottom
        resources.ApplyResources(Me.textAlignBottomToolStripButton, "textAlignBottomToolStripButton")
        Me.textAlignBottomToolStripButton.Name = "textAlignBottomToolStripButton"
        '
        'rotateToolStrip
        '
        Me.rotateToolStrip.Name = "rotateToolStrip"
        resources.ApplyResources(Me.rotateToolStrip, "rotateToolStrip")
        '
        'toolStripSeparator12
        '
        Me.toolStripSeparator12.Name = "toolStripSeparator12"
        resources.ApplyResources(Me.toolStripSeparator12, "toolStripSeparator12")
        '
        'formatCellStripDropDownButton
        '
        resources.ApplyResources(Me.formatCellStripDropDownButton, "formatCellStripDropDownButton")
        Me.formatCellStripDropDownButton.Items.AddRange(New Object() {resources.GetString("formatCellStripDropDownButton.Items"), resources.GetString("formatCellStripDropDownButton.Items1"), resources.GetString("formatCellStripDropDownButton.Items2"), resources.GetString("formatCellStripDropDownButton.Items3")})
        Me.formatCellStripDropDownButton.Name = "formatCellStripDropDownButton"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'oCellValue
        '
        Me.oCellValue.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.oCellValue, "oCellValue")
        Me.oCellValue.Name = "oCellValue"
        Me.oCellValue.TabStop = False
        '
        'colContextMenuStrip
        '
        Me.colContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NameSecCol, Me.ToolStripSeparator14, Me.DelCol, Me.AddCol, Me.FilterToolStripMenuItem, Me.ClearFilterToolStripMenuItem})
        Me.colContextMenuStrip.Name = "colContextMenuStrip"
        resources.ApplyResources(Me.colContextMenuStrip, "colContextMenuStrip")
        '
        'NameSecCol
        '
        Me.NameSecCol.Name = "NameSecCol"
        resources.ApplyResources(Me.NameSecCol, "NameSecCol")
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        resources.ApplyResources(Me.ToolStripSeparator14, "ToolStripSeparator14")
        '
        'DelCol
        '
        Me.DelCol.Name = "DelCol"
        resources.ApplyResources(Me.DelCol, "DelCol")
        '
        'AddCol
        '
        Me.AddCol.Name = "AddCol"
        resources.ApplyResources(Me.AddCol, "AddCol")
        '
        'FilterToolStripMenuItem
        '
        Me.FilterToolStripMenuItem.Name = "FilterToolStripMenuItem"
        resources.ApplyResources(Me.FilterToolStripMenuItem, "FilterToolStripMenuItem")
        '
        'ClearFilterToolStripMenuItem
        '
        Me.ClearFilterToolStripMenuItem.Name = "ClearFilterToolStripMenuItem"
        resources.ApplyResources(Me.ClearFilterToolStripMenuItem, "ClearFilterToolStripMenuItem")
        '
        'rowContextMenuStrip
        '
        Me.rowContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NameSecRow, Me.ToolStripSeparator6, Me.DelRow, Me.AddRow})
        Me.rowContextMenuStrip.Name = "rowContextMenuStrip"
        resources.ApplyResources(Me.rowContextMenuStrip, "rowContextMenuStrip")
        '
        'NameSecRow
        '
        Me.NameSecRow.Name = "NameSecRow"
        resources.ApplyResources(Me.NameSecRow, "NameSecRow")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'DelRow
        '
        Me.DelRow.Name = "DelRow"
        resources.ApplyResources(Me.DelRow, "DelRow")
        '
        'AddRow
        '
        Me.AddRow.Name = "AddRow"
        resources.ApplyResources(Me.AddRow, "AddRow")
        '
        'oSBox
        '
        Me.oSBox.BackColor = System.Drawing.SystemColors.Info
        resources.ApplyResources(Me.oSBox, "oSBox")
        Me.oSBox.Name = "oSBox"
        '
        'ReoGridControl
        '
        resources.ApplyResources(Me.ReoGridControl, "ReoGridControl")
        Me.ReoGridControl.BackColor = System.Drawing.Color.White
        Me.ReoGridControl.ColumnHeaderContextMenuStrip = Me.colContextMenuStrip
        Me.ReoGridControl.LeadHeaderContextMenuStrip = Nothing
        Me.ReoGridControl.Name = "ReoGridControl"
        Me.ReoGridControl.RowHeaderContextMenuStrip = Me.rowContextMenuStrip
        Me.ReoGridControl.Script = Nothing
        Me.ReoGridControl.SheetTabContextMenuStrip = Nothing
        Me.ReoGridControl.SheetTabNewButtonVisible = True
        Me.ReoGridControl.SheetTabVisible = True
        Me.ReoGridControl.SheetTabWidth = 60
        Me.ReoGridControl.ShowScrollEndSpacing = True
        '
        'dorraLix
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.oSBox)
        Me.Controls.Add(Me.oCellValue)
        Me.Controls.Add(Me.fontToolStrip)
        Me.Controls.Add(Me.toolGridProp)
        Me.Controls.Add(Me.ReoGridControl)
        Me.Name = "dorraLix"
        Me.toolGridProp.ResumeLayout(False)
        Me.toolGridProp.PerformLayout()
        Me.fontToolStrip.ResumeLayout(False)
        Me.fontToolStrip.PerformLayout()
        Me.colContextMenuStrip.ResumeLayout(False)
        Me.rowContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
