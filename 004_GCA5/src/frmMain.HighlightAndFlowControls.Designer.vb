Partial Class frmMain

    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripSeparator48 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightClickLoadoutAddTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuViewGroups As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusMoney As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents menuHelpForceUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabFeatures As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents toolbitVertFlowOverride As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbitHorizFlowOverride As System.Windows.Forms.ToolStripButton
    Friend WithEvents menuCharacterLibrary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitShowDirty As System.Windows.Forms.ToolStripButton
    Friend WithEvents flowUnified As GCA5.JumplessFlowLayoutPanel
    Friend WithEvents mnuRightClickHighlightYellow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightPink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightRed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightMagenta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightLime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightCyan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator49 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightClickHighlightGreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightBlue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator50 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTraitsHighlightYellow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightPink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightMagenta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightLime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightCyan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightRed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightGreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightBlue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightclickCollapse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsCollapse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents splitUsesAndInfo As System.Windows.Forms.SplitContainer
    Friend WithEvents UsesManager As GCA5.usrUsesManager
    Friend WithEvents menuToolsFloater As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbuttonFlowDirection As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents toolbuttonFlowDirectionLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbuttonFlowDirectionLeftNoWrap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbuttonFlowDirectionTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbuttonFlowDirectionTopNoWrap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator51 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbuttonUnifiedLayout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbitDisplayPrefs As System.Windows.Forms.ToolStripButton
    Friend WithEvents menuFileSaveAsTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblProblems As System.Windows.Forms.Label
    Friend WithEvents toolbitPreviewFavorite As System.Windows.Forms.ToolStripButton
    Friend WithEvents menuHelpGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbuttonLibraryPane As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator52 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTraitsLoadout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsLoadoutAdd As System.Windows.Forms.ToolStripMenuItem
End Class
