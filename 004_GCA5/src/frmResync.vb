''' <summary>
''' A dialog where the user picks which kinds of shared data and which of eleven trait lists to
''' resync, recorded as flags on a GCA5Engine.DialogOptions_Resync object. The constructor creates a
''' fresh options object and builds the trait checkboxes. Load restores the window placement and
''' then copies the options into every checkbox. From then on, each checkbox's CheckedChanged
''' handler writes its state back into the options. A caller that assigns Options must do so before
''' the form loads, or the checkboxes will not show it; after closing, the caller reads Canceled and
''' Options.
''' </summary>
Public Class frmResync

    ''' <summary>
    ''' Starts True, so any close other than btnOK, such as the title-bar close button, counts as a
    ''' cancel; only btnOK_Click sets it False.
    ''' </summary>
    Private _Canceled As Boolean = True
    Public Property Canceled() As Boolean
        Get
            Return _Canceled
        End Get
        Set(ByVal value As Boolean)
            _Canceled = value
        End Set
    End Property

    ''' <summary>
    ''' All checkbox handlers write into whichever object this field holds when they fire.
    ''' </summary>
    Private MyOptions As GCA5Engine.DialogOptions_Resync
    Public Property Options() As GCA5Engine.DialogOptions_Resync
        Get
            Return MyOptions
        End Get
        Set(ByVal value As GCA5Engine.DialogOptions_Resync)
            MyOptions = value
        End Set
    End Property

    ''' <summary>
    ''' In tablet mode nothing is saved, because Load sized the form to frmMain rather than to the
    ''' saved bounds.
    ''' </summary>
    Private Sub frmResync_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If frmMain.DisplayConfig.InTabletMode = True Then
            Exit Sub
        End If

        With frmMain.WindowsConfig
            .ResyncState = Me.WindowState
            ' Location and size are saved only in the Normal state, so closing while maximized or
            ' minimized keeps the last restored bounds for the next open.
            If Me.WindowState = FormWindowState.Normal Then
                .ResyncLocation = Me.Location
                .ResyncSize = Me.Size
            End If
        End With

    End Sub

    Private Sub frmResync_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Tablet mode always opens the dialog over the main window at the same size, ignoring
        ' saved placement.
        If frmMain.DisplayConfig.InTabletMode = True Then
                Me.WindowState = FormWindowState.Normal
                Me.Location = frmMain.Location
                Me.Size = frmMain.Size
        Else
            ' A zero width or height means no bounds have been saved yet, so the designer's
            ' location and size are kept.
            If frmMain.WindowsConfig.ResyncSize.Width > 0 AndAlso frmMain.WindowsConfig.ResyncSize.Height > 0 Then
                Me.Location = frmMain.WindowsConfig.ResyncLocation
                Me.Size = frmMain.WindowsConfig.ResyncSize
            End If
            ' State is applied after location and size, so a saved Maximized state still has the
            ' stored bounds to restore to.
            Me.WindowState = frmMain.WindowsConfig.ResyncState
        End If

        If UIConfig.HideResyncExplainer = True Then
            blockExplainer.Hide()
        End If

        ' Must run after the constructor has built the trait boxes, since it sets them from
        ' MyOptions.TraitType.
        Call RefreshCheckBoxes()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Canceled = False
        Me.Close()

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Canceled = True
        Me.Close()

    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyOptions = New GCA5Engine.DialogOptions_Resync
        BuildTraitCheckBoxes()

    End Sub
    ''' <summary>
    ''' Stacks eleven checkboxes down pnlTraitOptions, one per trait list index 1 to 11, labelled by
    ''' ReturnLongListName. Each row moves down by the box height plus 6 pixels of vertical margin;
    ''' with a height of 17 the rows land at 3, 26, 49 and so on.
    ''' </summary>
    Private Sub BuildTraitCheckBoxes()

        Dim ChkBox As CheckBox
        Dim CLeft As Integer = 3
        Dim CTop As Integer = 3

        For i As Integer = 1 To 11
            ChkBox = New CheckBox
            With ChkBox
                .Size = New Size(20, 17)
                .AutoSize = True
                pnlTraitOptions.Controls.Add(ChkBox)
                ' The index is stored as the control name; RefreshCheckBoxes and
                ' TraitsBox_CheckedChanged parse it back with Val to pick the TraitType entry.
                .Name = CStr(i)
                .Text = GCA5Engine.modHelperFunctions.ReturnLongListName(i)
                .Margin = New Padding(3)
                .Location = New System.Drawing.Point(CLeft, CTop)
                .Visible = True
                .Enabled = True
                ' Every trait box shares one handler, which tells the boxes apart only by Name.
                AddHandler ChkBox.CheckedChanged, AddressOf TraitsBox_CheckedChanged
                CTop += .Size.Height + .Margin.Top + .Margin.Bottom
            End With
        Next

        pnlTraitOptions.Refresh()

    End Sub

    Private Sub RefreshCheckBoxes()

        ' Each general box is cleared first and then checked only if its option flag is True, so
        ' every box ends matching MyOptions.
        Me.chkSkillTypes.Checked = False
        Me.chkDamageBreaks.Checked = False
        Me.chkDamageList.Checked = False
        Me.chkCategories.Checked = False
        Me.chkGroups.Checked = False
        Me.chkBody.Checked = False
        Me.chkSymbols.Checked = False
        Me.chkBonusClasses.Checked = False

        If MyOptions.BodyParts = True Then Me.chkBody.Checked = True
        If MyOptions.Categories = True Then Me.chkCategories.Checked = True
        If MyOptions.DamageBreaks = True Then Me.chkDamageBreaks.Checked = True
        If MyOptions.BasicDamageList = True Then Me.chkDamageList.Checked = True
        If MyOptions.Groups = True Then Me.chkGroups.Checked = True
        If MyOptions.SkillTypes = True Then Me.chkSkillTypes.Checked = True
        If MyOptions.Symbols = True Then Me.chkSymbols.Checked = True
        If MyOptions.BonusClasses = True Then Me.chkBonusClasses.Checked = True

        Me.chkRestrictCats.Checked = False
        Me.chkRestrictDamage.Checked = False
        If MyOptions.TraitRestrictCats = True Then chkRestrictCats.Checked = True
        If MyOptions.TraitRestrictDamage = True Then chkRestrictDamage.Checked = True

        Dim ctlControl As Control
        Dim cbBox As CheckBox
        Dim lItem As Integer

        ' Only CheckBox controls in the panel are matched; each box's name gives the TraitType
        ' index, for example box "7" reads TraitType(7).
        For Each ctlControl In pnlTraitOptions.Controls
            If TypeOf (ctlControl) Is System.Windows.Forms.CheckBox Then
                cbBox = CType(ctlControl, CheckBox)
                lItem = Val(cbBox.Name)
                If MyOptions.TraitType(lItem) = True Then
                    cbBox.Checked = True
                Else
                    cbBox.Checked = False
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each general handler like this one copies one checkbox into one option flag. The All and
    ''' None buttons rely on these handlers, because they only set Checked.
    ''' </summary>
    Private Sub chkSkillTypes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSkillTypes.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.SkillTypes = True
        Else
            MyOptions.SkillTypes = False
        End If

    End Sub
    Private Sub chkDamageList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDamageList.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.BasicDamageList = True
        Else
            MyOptions.BasicDamageList = False
        End If

    End Sub
    Private Sub chkDamageBreaks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDamageBreaks.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.DamageBreaks = True
        Else
            MyOptions.DamageBreaks = False
        End If

    End Sub
    Private Sub chkCategories_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCategories.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.Categories = True
        Else
            MyOptions.Categories = False
        End If

    End Sub
    Private Sub chkGroups_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGroups.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.Groups = True
        Else
            MyOptions.Groups = False
        End If

    End Sub

    Private Sub chkBody_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBody.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.BodyParts = True
        Else
            MyOptions.BodyParts = False
        End If

    End Sub

    Private Sub chkSymbols_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSymbols.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.Symbols = True
        Else
            MyOptions.Symbols = False
        End If

    End Sub

    Private Sub chkBonusClasses_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBonusClasses.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.BonusClasses = True
        Else
            MyOptions.BonusClasses = False
        End If

    End Sub

    ''' <summary>
    ''' The two restrict boxes are set apart from the general group: the General All and None
    ''' buttons leave them unchanged.
    ''' </summary>
    Private Sub chkRestrictCats_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRestrictCats.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.TraitRestrictCats = True
        Else
            MyOptions.TraitRestrictCats = False
        End If

    End Sub
    Private Sub chkRestrictDamage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRestrictDamage.CheckedChanged

        If CType(sender, CheckBox).Checked = True Then
            MyOptions.TraitRestrictDamage = True
        Else
            MyOptions.TraitRestrictDamage = False
        End If

    End Sub
    ''' <summary>
    ''' Shared by all eleven trait boxes; a change to box "4", for example, writes its Checked state
    ''' to TraitType(4).
    ''' </summary>
    Private Sub TraitsBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim cbBox As CheckBox
        Dim lItem As Integer

        cbBox = CType(sender, CheckBox)
        lItem = Val(cbBox.Name)
        If cbBox.Checked = True Then
            MyOptions.TraitType(lItem) = True
        Else
            MyOptions.TraitType(lItem) = False
        End If

    End Sub

    ''' <summary>
    ''' Setting Checked fires each box's CheckedChanged handler, which is what updates MyOptions;
    ''' boxes already checked fire no event and keep their flag.
    ''' </summary>
    Private Sub btnGeneralAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneralAll.Click

        chkBody.Checked = True
        chkCategories.Checked = True
        chkDamageBreaks.Checked = True
        chkDamageList.Checked = True
        chkGroups.Checked = True
        chkSkillTypes.Checked = True
        chkSymbols.Checked = True
        chkBonusClasses.Checked = True

    End Sub
    Private Sub btnGeneralNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneralNone.Click

        chkBody.Checked = False
        chkCategories.Checked = False
        chkDamageBreaks.Checked = False
        chkDamageList.Checked = False
        chkGroups.Checked = False
        chkSkillTypes.Checked = False
        chkSymbols.Checked = False
        chkBonusClasses.Checked = False

    End Sub

    ''' <summary>
    ''' Each change fires TraitsBox_CheckedChanged, so all eleven TraitType flags end True.
    ''' </summary>
    Private Sub btnTraitsAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraitsAll.Click

        Dim ChkBox As CheckBox
        Dim ctlControl As Object

        For Each ctlControl In pnlTraitOptions.Controls
            If TypeOf (ctlControl) Is System.Windows.Forms.CheckBox Then
                ChkBox = CType(ctlControl, CheckBox)
                ChkBox.Checked = True
            End If
        Next

    End Sub
    ''' <summary>
    ''' Clears every trait box, and TraitsBox_CheckedChanged sets the matching TraitType flags
    ''' False.
    ''' </summary>
    Private Sub btnTraitsNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraitsNone.Click

        Dim ChkBox As CheckBox
        Dim ctlControl As Object

        For Each ctlControl In pnlTraitOptions.Controls
            If TypeOf (ctlControl) Is System.Windows.Forms.CheckBox Then
                ChkBox = CType(ctlControl, CheckBox)
                ChkBox.Checked = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Any change to the box, whether checking or unchecking, hides the explainer and sets
    ''' HideResyncExplainer, which later Loads read to hide it at once.
    ''' </summary>
    Private Sub chkExplainer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExplainer.CheckedChanged

        blockExplainer.Hide()
        UIConfig.HideResyncExplainer = True

    End Sub
End Class
