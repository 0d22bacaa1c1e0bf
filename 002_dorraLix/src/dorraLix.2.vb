''' <summary>
''' EGrid component facilities
''' </summary>

Partial Public Class dorraLix
    Inherits System.Windows.Forms.UserControl

    ' """Style Controls"""
    ' """Border Style menu ToolStrip and ContextMenuStrip"""

    Private WithEvents leftRightBoldToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' Declared WithEvents, like every field here, so methods with a Handles clause in any part of
    ''' this partial class receive this item's events; assigning a new instance to the field moves
    ''' those handlers to it.
    ''' </summary>
    Private WithEvents leftRightDotToolStripMenuItem As ToolStripMenuItem
    Private WithEvents leftRightDashToolStripMenuItem As ToolStripMenuItem
    Private WithEvents toolStripSeparator9 As ToolStripSeparator
    ''' <summary>
    ''' A ToolStripSplitButton has a main button and a drop-down arrow, so the split button and each
    ''' of its four menu items below raise separate Click events; the same five-member pattern
    ''' repeats for the bottom, left, right and both slash groups.
    ''' </summary>
    Private WithEvents topSolidToolStripButton As ToolStripSplitButton
    Private WithEvents topSolidToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' The field name is spelled as it stands, and any Handles clause or designer code must use
    ''' this exact identifier.
    ''' </summary>
    Private WithEvents topBlodToolStripMenuItem As ToolStripMenuItem
    Private WithEvents topDotToolStripMenuItem As ToolStripMenuItem
    Private WithEvents topDashToolStripMenuItem As ToolStripMenuItem
    Private WithEvents bottomToolStripButton As ToolStripSplitButton
    Private WithEvents bottomSolidToolStripMenuItem As ToolStripMenuItem
    Private WithEvents bottomBoldToolStripMenuItem As ToolStripMenuItem
    Private WithEvents bottomDotToolStripMenuItem As ToolStripMenuItem
    Private WithEvents bottomDashToolStripMenuItem As ToolStripMenuItem
    Private WithEvents leftSolidToolStripButton As ToolStripSplitButton
    Private WithEvents leftSolidToolStripMenuItem As ToolStripMenuItem
    Private WithEvents leftBoldToolStripMenuItem As ToolStripMenuItem
    Private WithEvents leftDotToolStripMenuItem As ToolStripMenuItem
    Private WithEvents leftDashToolStripMenuItem As ToolStripMenuItem
    Private WithEvents rightSolidToolStripButton As ToolStripSplitButton
    Private WithEvents rightSolidToolStripMenuItem As ToolStripMenuItem
    Private WithEvents rightBoldToolStripMenuItem As ToolStripMenuItem
    Private WithEvents rightDotToolStripMenuItem As ToolStripMenuItem
    Private WithEvents rightDashToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' A separator only draws a divider between groups of items on the strip.
    ''' </summary>
    Private WithEvents toolStripSeparator8 As ToolStripSeparator
    Private WithEvents slashRightSolidToolStripButton As ToolStripSplitButton
    Private WithEvents slashRightSolidToolStripMenuItem As ToolStripMenuItem
    Private WithEvents slashRightBoldToolStripMenuItem As ToolStripMenuItem
    Private WithEvents slashRightDotToolStripMenuItem As ToolStripMenuItem
    Private WithEvents slashRightDashToolStripMenuItem As ToolStripMenuItem
    Private WithEvents slashLeftSolidToolStripButton As ToolStripSplitButton
    Private WithEvents slashLeftSolidToolStripMenuItem As ToolStripMenuItem
    Private WithEvents slashLeftBoldToolStripMenuItem As ToolStripMenuItem
    Private WithEvents slashLeftDotToolStripMenuItem As ToolStripMenuItem
    Private WithEvents slashLeftDashToolStripMenuItem As ToolStripMenuItem
    Private WithEvents toolStripSeparator1 As ToolStripSeparator

    ' """Cell Style setting Menu"""
    Private WithEvents cellMergeToolStripButton As ToolStripButton
    Private WithEvents unmergeRangeToolStripButton As ToolStripButton
    Private WithEvents toolStripSeparator5 As ToolStripSeparator
    ''' <summary>
    ''' Unlike the other fields, this is a whole ToolStrip, a container for items rather than an
    ''' item itself.
    ''' </summary>
    Private WithEvents fontToolStrip As ToolStrip
    ''' <summary>
    ''' The combo box raises TextChanged for typed text and SelectedIndexChanged for a picked entry,
    ''' and these are separate events.
    ''' </summary>
    Private WithEvents fontSizeToolStripComboBox As ToolStripComboBox
    Private WithEvents enlargeFontToolStripButton As ToolStripButton
    Private WithEvents fontSmallerToolStripButton As ToolStripButton
    ''' <summary>
    ''' These are plain ToolStripButtons, so their Checked state does not change on click unless
    ''' CheckOnClick is set.
    ''' </summary>
    Private WithEvents boldToolStripButton As ToolStripButton
    Private WithEvents italicToolStripButton As ToolStripButton
End Class
