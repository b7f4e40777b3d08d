' Edits the score display settings of a set of GCATrait items, one tab per trait, and can restore
' them afterwards. Setting Items builds a tab holding a usrScoreDisplayBuilder for each trait and
' stores a copy of each trait as an undo snapshot. Moving to a tab rebuilds that page's display. A
' user close with Canceled still True, or any other close reason, runs RollBack, which copies each
' snapshot back into its trait and re-registers the trait with its owner.
Imports GCA5Engine

Public Class frmDisplayScoreBuilder
	 
	Private pEditItems As Collection
	Private pUndoItems As Collection
	''' <summary>
	''' Last selected tab index, reapplied after CreateTabs rebuilds the pages.
	''' </summary>
	Private curTab As Integer = 0
	Private Refreshing As Boolean = False
	''' <summary>
	''' True while tabs are rebuilt, so the tab-changing handler neither updates curTab nor builds
	''' displays.
	''' </summary>
	Private Loading As Boolean = False
	Private Class CUndoItem
		Public OriginalItem As Object
		Public UndoCopyItem As Object
		Public Mods As New Collection
	End Class
	''' <summary>
	''' Starts True, so only the OK button keeps the edits.
	''' </summary>
	Public Property Canceled As Boolean = True
	''' <summary>
	''' Setting this takes the undo snapshots, so set it before any edits happen.
	''' </summary>
	Public Property Items() As Collection
		Get
			Return pEditItems
		End Get
		Set(ByVal value As Collection)
			pEditItems = value
			CreateTabs()
			CreateUndoItems()
		End Set
	End Property

	Public Sub New()
		InitializeComponent()
		pEditItems = New Collection
		pUndoItems = New Collection
	End Sub

	Private Sub frmDisplayScoreBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If frmMain.DisplayConfig.InTabletMode Then
			Me.WindowState = FormWindowState.Normal
			Me.Location = frmMain.Location
			Me.Size = frmMain.Size
		End If
	End Sub
	Private Sub frmTLBuilder_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Only user closes check Canceled; every other close reason rolls back.
		Select Case e.CloseReason
			Case System.Windows.Forms.CloseReason.UserClosing
				If Me.Canceled = True Then
					RollBack()
				End If
			Case Else
				RollBack()
		End Select
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Canceled = False
		Me.Close()
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Canceled = True
		Me.Close()
	End Sub

	Private Sub tabsItems_SelectedIndexChanging(ByVal sender As Object, ByVal e As C1.Win.C1Command.SelectedIndexChangingEventArgs) Handles tabsItems.SelectedIndexChanging
		If e.NewIndex < 0 Then Exit Sub
		If Loading = True Then Exit Sub
		If Loading = False Then curTab = e.NewIndex
		Dim use_page As usrScoreDisplayBuilder
		' Each tab page holds one usrScoreDisplayBuilder, added in CreateTabs.
		For Each use_page In tabsItems.TabPages(e.NewIndex).Controls
			use_page.BuildDisplay()
		Next use_page

	End Sub

	Private Sub CreateTabs()
		Loading = True
		tabsItems.TabPages.Clear()
		For Each gtrt As GCATrait In pEditItems
			Dim Atab As New C1.Win.C1Command.C1DockingTabPage
			Atab.Text = gtrt.FullNameTL
			tabsItems.TabPages.Add(Atab)
			Dim lvarea As New usrScoreDisplayBuilder
			lvarea.EditItem = gtrt
			Atab.Controls.Add(lvarea)
			lvarea.Enabled = True
			lvarea.Visible = True
			lvarea.Dock = DockStyle.Fill
			lvarea.Name = "editarea"
		Next gtrt
		Loading = False
		' Runs after Loading is cleared, so the changing handler builds the restored tab.
		tabsItems.SelectedIndex = curTab
	End Sub

	Private Sub RefreshForm()
		Refreshing = True
		Refreshing = False
	End Sub
	Private Sub CreateUndoItems()
		Dim undoitem As CUndoItem
		Dim gtrt As GCATrait
		Dim undocopy As GCATrait
		For Each gtrt In pEditItems
			undoitem = New CUndoItem
			undocopy = New GCATrait
			pUndoItems.Add(undoitem)
			undoitem.OriginalItem = gtrt
			' Snapshot of the trait as it was when Items was set.
			gtrt.CopyTo(undocopy)
			undoitem.UndoCopyItem = undocopy
		Next gtrt
	End Sub
	Private Sub RollBack()
		Me.Cursor = Cursors.WaitCursor
		frmWorking.Visible = False
		frmWorking.Font = Me.Font
		frmWorking.Show(Me)
		' Items must be non-empty; every trait is undone against this one character.
		Dim import_char As GCACharacter = pEditItems.Item(1).owner
		Dim gtrt As GCATrait
		Dim undoitem As CUndoItem
		Dim origName As String, origsubName As String
		Dim name As String, subname As String
		For Each undoitem In pUndoItems
			gtrt = undoitem.OriginalItem
			WorkPrint("Canceling changes to " & gtrt.FullName & "...", Priority.Low)
			origName = gtrt.Name
			origsubName = gtrt.NameExt
			' Taboos, bonuses and modifiers are removed before the copy-back so the edited
			' versions do not stay registered with the character.
			import_char.RemoveTaboosFromOwner(gtrt)
			import_char.RemoveBonusesFromOwner(gtrt, True)
			If gtrt.Mods.Count > 0 Then
				For Each amod As GCAModifier In gtrt.Mods
					import_char.RemoveMod(gtrt, amod.CollectionKey)
				Next amod
			End If
			undoitem.UndoCopyItem.CopyTo(gtrt)
			gtrt.Owner.AddTaboosFromOwner(gtrt)
			gtrt.Owner.AddBonusesFromOwner(gtrt)
			name = gtrt.Name
			subname = gtrt.NameExt
			' Renames only when the restored name or extension differs from the edited one.
			If name <> origName OrElse subname <> origsubName Then
				import_char.RenameItem(gtrt, name, subname, False, False)
			End If
			gtrt.Calculate()
			' After recalculating, pushes the restored values onward and marks the trait changed.
			import_char.PushTrickle(gtrt)
			gtrt.Dirty = True
		Next undoitem
		frmWorking.Close()
		Me.Cursor = Cursors.Default
	End Sub

End Class
