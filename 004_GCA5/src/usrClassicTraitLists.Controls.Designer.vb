Partial Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents splitTraitsClassic As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlLibraryItems As System.Windows.Forms.Panel
    Friend WithEvents lblLibraryItems As System.Windows.Forms.Label
    Friend WithEvents lblLibImage As System.Windows.Forms.Label
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents pnlCharacterItems As System.Windows.Forms.Panel
    Friend WithEvents lblCharacterItems As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCustomize As System.Windows.Forms.Button
    Friend WithEvents comboCats As System.Windows.Forms.ComboBox
    Friend WithEvents pnlLibrary As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lstSysList As System.Windows.Forms.ListBox
    Friend WithEvents lstCharList As System.Windows.Forms.ListBox
    Friend WithEvents pnlCharStuff As System.Windows.Forms.Panel
    Friend WithEvents pnlSysStuff As System.Windows.Forms.Panel
    Friend WithEvents usrEditButtons As GCA5.usrCharacterEditTools
    Friend WithEvents popupRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRightClickEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnurightclickDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightClickHighlight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickGMSheet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickGMSheetOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickGMSheetOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickBonuses As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickBonusesOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickBonusesOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickParent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickParentAddTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickParentRemoveFrom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightClickParentAddFlag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickParentRemoveFlag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickComponent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickComponentEnable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickComponentDisable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnurightclickModifiers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRightClickNeeds As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickNeedsCheckAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickNeedsCheckSelected As System.Windows.Forms.ToolStripMenuItem

End Class
