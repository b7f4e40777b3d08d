' A WinForms user control that edits one GCA5Engine Bonus through a sentence-like row of clickable
' BBCode labels and a free-text box that holds the full bonus text. Setting the Bonus property
' records the owner, seeds the list of traits already referenced, and redraws the control. Each
' label's MouseUp opens a context menu. A pick from a menu changes fields on the bonus and calls
' RebuildBonus, which turns the parts into text, parses that text back into parts, redraws through
' RefreshForm (which also sizes the control and fills the preview through RefreshGenerates), and
' raises BonusChanged. Typing in the text box works the other way: when the box is validated, the
' parts are rebuilt from the typed text.
Imports GCA5Engine
Public Class usrBonusBuilder

#Region "Events"
    ''' <summary>
    ''' Raised after every applied edit. The sender argument lets a host that holds several builders
    ''' tell which one changed.
    ''' </summary>
    Public Event BonusChanged(ByVal sender As usrBonusBuilder)
    ''' <summary>
    ''' Raised only by the delete button. The control does not remove itself or clear its bonus, so
    ''' the host has to act on this event.
    ''' </summary>
    Public Event DeleteMe(ByVal sender As usrBonusBuilder)
#End Region

#Region "Declarations"
    'Private Declarations
    Private MyBonus As Bonus
    ''' <summary>
    ''' Taken from MyBonus.Owner each time the Bonus property is assigned.
    ''' </summary>
    Private BonusOwner As ICollectibleObject
    ''' <summary>
    ''' The character at the root of the bonus's ownership chain, found in InitList. The trait
    ''' submenus and the target-tag submenu read their lists from it, so those menus need a Bonus to
    ''' have been assigned first.
    ''' </summary>
    Private BaseChar As GCACharacter
    ''' <summary>
    ''' Index 0 is the giving wording and index 1 is the gaining wording. ShowGivesOrGainsMenu uses
    ''' these same indexes for its two menu items.
    ''' </summary>
    Private GivesGains() As String = New String() {"I'm giving a bonus of", "I'm gaining a bonus of"}
    ''' <summary>
    ''' Same order as GivesGains, with the gaining words colored. RefreshForm picks index 1 when
    ''' IsGains is set and index 0 when it is not.
    ''' </summary>
    Private GivesGainsBBC() As String = New String() {"I'm giving a bonus of", "I'm [color=green]gaining [/color]a bonus of"}
    ''' <summary>
    ''' When the menu is built, "-" becomes a separator and "something else" is added disabled.
    ''' Every other entry is copied verbatim into BonusPart when it is clicked.
    ''' </summary>
    Private SomeValues() As String = New String() {"+1", "+2", "-1", "-2", "-", "something else"}
    ''' <summary>
    ''' Plain texts for the fixed and per-level menu items. They are trimmed before use.
    ''' </summary>
    Private FixedOrLeveled() As String = New String() {"as a fixed value", "on a per-level basis"}
    ''' <summary>
    ''' Label texts: index 0 is shown for BonusType 3 and 4, and index 1 for every other type.
    ''' </summary>
    Private FixedOrLeveledBBC() As String = New String() {"as a fixed value", "on a [color=green]per-level [/color]basis"}
    ''' <summary>
    ''' AppliesToMenuItem_Click matches these entries by their exact text, so renaming one here
    ''' breaks that match. ShowAppliesToMenu gives "my trait" and "something else" special handling.
    ''' </summary>
    Private AppliesTo() As String = New String() {"me", "my owner", "my parent", "my trait", "something else"}
    ''' <summary>
    ''' Source choices for the From menu. "my trait" opens a submenu of the character's traits, and
    ''' the other entry is added without a click handler.
    ''' </summary>
    Private Froms() As String = New String() {"my trait", "something else"}
    ''' <summary>
    ''' "tag" opens a submenu of library target tags. "level" and "points" set the tag directly
    ''' through TargetTagMenuItem_Click.
    ''' </summary>
    Private TargetTag() As String = New String() {"level", "points", "tag"}
    ''' <summary>
    ''' Deduplicated display strings shaped as CombinedName plus " [ ListName ]" for traits this
    ''' bonus has pointed at. They are offered as quick picks at the top of the From and AppliesTo
    ''' menus, and the quick-trait handlers parse them back by their list-name suffix.
    ''' </summary>
    Private ListOfReferencedTraits As New List(Of String)
#End Region

#Region "Properties"
    Public Property Bonus() As Bonus
        Get
            Return MyBonus
        End Get
        Set(ByVal value As Bonus)
            MyBonus = value
            ' The order matters: the owner is read from the new bonus, InitList then uses MyBonus
            ' to find BaseChar and rebuild the quick list, and only then does RefreshForm draw.
            ' The value must not be Nothing, because its Owner is read at once.
            BonusOwner = MyBonus.Owner
            InitList()
            RefreshForm()
        End Set
    End Property
#End Region

#Region "Event Handlers"
    Private Sub usrBonusBuilder_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        ' Label sizes follow the font, and RefreshForm recomputes the panel and control heights
        ' from those sizes.
        RefreshForm()
    End Sub

    ''' <summary>
    ''' Validated fires only after focus leaves the box, so the typed text is parsed once rather
    ''' than on every keystroke. The labels are then redrawn to match the parsed parts before the
    ''' host is notified.
    ''' </summary>
    Private Sub txtBonus_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBonus.Validated
        MyBonus.ResetBonusPartsFromText(Me.txtBonus.Text)
        Me.RefreshForm()
        RaiseEvent BonusChanged(Me)
    End Sub

    ''' <summary>
    ''' Each label opens its own menu, placed just below that label in pnlHouse coordinates.
    ''' </summary>
    Private Sub bblFrom_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblFrom.MouseUp
        ShowFromMenu()
    End Sub

    Private Sub bblGivesOrGains_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblGivesOrGains.MouseUp
        ShowGivesOrGainsMenu()
    End Sub

    Private Sub bblAppliesTo_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblAppliesTo.MouseUp
        ShowAppliesToMenu()
    End Sub

    Private Sub bblFixedOrLeveled_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblFixedOrLeveled.MouseUp
        ShowFixedOrLeveledMenu()
    End Sub

    Private Sub bblValue_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblValue.MouseUp
        ShowValueMenu()
    End Sub

    Private Sub bblTargetTag_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblTargetTag.MouseUp
        ShowTargetTagMenu()
    End Sub

    Private Sub bblOnlyIf_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblOnlyIf.MouseUp
        ' The label's left image acts as a delete control for this clause, and a click anywhere
        ' else on the label opens the clause's menu.
        If e.ClickLeftImage Then
            RemoveOnlyIf()
        Else
            ShowOnlyIfMenu()
        End If
    End Sub

    Private Sub bblUnless_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblUnless.MouseUp
        If e.ClickLeftImage Then
            RemoveUnless()
        Else
            ShowUnlessMenu()
        End If
    End Sub

    Private Sub bblClass_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblClass.MouseUp
        If e.ClickLeftImage Then
            RemoveClass()
        Else
            ShowClassMenu()
        End If
    End Sub

    Private Sub bblListAs_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblListAs.MouseUp
        ' The ListAs and When labels react only to a click on their left image, which removes the
        ' clause. They have no menu of their own, so adding these clauses goes through the button
        ' menu.
        If e.ClickLeftImage Then
            RemoveListAs()
        End If
    End Sub

    Private Sub bblWhen_MouseUp(ByVal sender As Object, ByVal e As GCA5.MiserBBCodeImageLabelMouseEventArgs) Handles bblWhen.MouseUp
        If e.ClickLeftImage Then
            RemoveWhen()
        End If
    End Sub

    Private Sub lblButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblButton.MouseUp
        ShowButtonMenu()
    End Sub

    Private Sub ImGivingThisBonusToToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImGivingThisBonusToToolStripMenuItem.Click
        ' Switching to giving makes the current source the target, so the trait the bonus was
        ' gained from becomes the one it is given to.
        MyBonus.IsGains = False
        MyBonus.TargetPrefix = MyBonus.FromPrefix
        MyBonus.TargetName = MyBonus.FromName
        MyBonus.TargetExt = MyBonus.FromExt
        MyBonus.TargetType = MyBonus.FromType
        RebuildBonus()
    End Sub

    Private Sub ImGainingThisBonusFromToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImGainingThisBonusFromToolStripMenuItem.Click
        ' The mirror of the giving handler: the current target is copied into the From fields. The
        ' label text set first is replaced when RebuildBonus redraws.
        Me.bblGivesOrGains.Text = GivesGains(1)
        MyBonus.IsGains = True
        MyBonus.FromPrefix = MyBonus.TargetPrefix
        MyBonus.FromName = MyBonus.TargetName
        MyBonus.FromExt = MyBonus.TargetExt
        MyBonus.FromType = MyBonus.TargetType
        RebuildBonus()
    End Sub

    Private Sub AsAFixedValueToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AsAFixedValueToolStripMenuItem.Click
        ' Per-level types 1 and 2 become fixed types 3 and 4. For example, type 2 becomes 4. Any
        ' other type, including one that is already fixed, is left as it is.
        Select Case MyBonus.BonusType
            Case 1 : MyBonus.BonusType = 3
            Case 2 : MyBonus.BonusType = 4
        End Select
        RebuildBonus()
    End Sub

    Private Sub AsAPerlevelValueToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AsAPerlevelValueToolStripMenuItem.Click
        ' The reverse mapping: 3 becomes 1 and 4 becomes 2. Other types are left unchanged.
        Select Case MyBonus.BonusType
            Case 3 : MyBonus.BonusType = 1
            Case 4 : MyBonus.BonusType = 2
        End Select
        RebuildBonus()
    End Sub

    ''' <summary>
    ''' Attached at runtime in ShowValueMenu. The clicked item's text becomes BonusPart, so picking
    ''' "+2" sets BonusPart to "+2", and the rebuild then regenerates the full text around it.
    ''' </summary>
    Private Sub SomeValuesMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String = ""
        If sender Is Nothing Then Exit Sub
        s = DirectCast(sender, ToolStripMenuItem).Text
        If s = "-" Then Exit Sub
        If s = "something else" Then
        Else
            MyBonus.BonusPart = s
        End If
        RebuildBonus()
    End Sub

    ''' <summary>
    ''' Used for the library target-tag submenu items. Affects follows the chosen tag only when the
    ''' bonus has no string value. Any string value forces "otherstring", and a library tag other
    ''' than level or points leaves Affects as it was when there is no string value.
    ''' </summary>
    Private Sub TargetTagRefItemMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String = ""
        If sender Is Nothing Then Exit Sub
        s = DirectCast(sender, ToolStripMenuItem).Text
        If s = "-" Then Exit Sub
        MyBonus.TargetTag = s
        If MyBonus.StringValueText = "" Then
            If MyBonus.TargetTag = "level" Then MyBonus.Affects = "level"
            If MyBonus.TargetTag = "points" Then MyBonus.Affects = "points"
        Else
            MyBonus.Affects = "otherstring"
        End If
        RebuildBonus()
    End Sub

    ''' <summary>
    ''' The top-level "level" and "points" items set Affects and TargetTag together. "tag" only
    ''' hosts the submenu, so clicking it changes nothing and just rebuilds.
    ''' </summary>
    Private Sub TargetTagMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String = ""
        If sender Is Nothing Then Exit Sub
        s = DirectCast(sender, ToolStripMenuItem).Text
        If s = "-" Then Exit Sub

        Select Case s
            Case "level" : MyBonus.Affects = "level" : MyBonus.TargetTag = "level"
            Case "points" : MyBonus.Affects = "points" : MyBonus.TargetTag = "points"
            Case "tag"
        End Select
        RebuildBonus()
    End Sub

    Private Sub RemoveTheBonusClassesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveTheBonusClassesToolStripMenuItem.Click
        ' Creating classes from empty text clears them, which is the same action RemoveClass
        ' takes.
        MyBonus.CreateClasses("")
        RebuildBonus()
    End Sub

    Private Sub RemoveTheUnlessClauseToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveTheUnlessClauseToolStripMenuItem.Click
        MyBonus.Unless = ""
        RebuildBonus()
    End Sub

    Private Sub RemoveThisExceptionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveThisExceptionToolStripMenuItem.Click
        MyBonus.OnlyIf = ""
        RebuildBonus()
    End Sub

    ''' <summary>
    ''' Dispatches on the item text, so each case must equal a string that ShowButtonMenu adds.
    ''' Adding a clause fills it with placeholder text so that the clause is non-empty and its label
    ''' becomes visible on the next refresh.
    ''' </summary>
    Private Sub ButtonMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String = ""
        If sender Is Nothing Then Exit Sub
        s = DirectCast(sender, ToolStripMenuItem).Text
        If s = "-" Then Exit Sub
        Select Case s
            Case "Remove the OnlyIf clause" : RemoveOnlyIf()
            Case "Add an OnlyIf clause" : MyBonus.OnlyIf = "add your exception!" : RebuildBonus(True)
            Case "Remove the Unless clause" : RemoveUnless()
            Case "Add an Unless clause" : MyBonus.Unless = "add your exception!" : RebuildBonus(True)
            Case "Remove the bonus classes" : RemoveClass()
            Case "Add bonus classes" : MyBonus.CreateClasses("Name Your Class") : RebuildBonus(True)
            Case "Remove the ListAs clause" : RemoveListAs()
            Case "Add a ListAs clause" : MyBonus.ListAs = "%value% from %name%" : RebuildBonus(True)
            Case "Remove the When clause" : RemoveWhen()
            Case "Add a When clause" : MyBonus.Notes = "affected by bonus" : RebuildBonus(True)
        End Select
    End Sub

    ''' <summary>
    ''' Each choice sets a negative TargetType with a fixed name, clears the extension and prefix,
    ''' and resets the tag to "level". RefreshForm shows -2 as "me" and -1 as "my owner". Choosing
    ''' "me" first copies the current target into the From fields and turns gaining on, so the
    ''' previous target is kept as the source.
    ''' </summary>
    Private Sub AppliesToMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String = ""
        If sender Is Nothing Then Exit Sub
        s = DirectCast(sender, ToolStripMenuItem).Text
        If s = "-" Then Exit Sub
        Select Case s
            Case "me"
                MyBonus.IsGains = True
                MyBonus.FromPrefix = MyBonus.TargetPrefix
                MyBonus.FromName = MyBonus.TargetName
                MyBonus.FromExt = MyBonus.TargetExt
                MyBonus.FromType = MyBonus.TargetType
                MyBonus.TargetType = -2
                MyBonus.TargetName = "me"
                MyBonus.TargetExt = ""
                MyBonus.TargetPrefix = ""
                MyBonus.TargetTag = "level"
                RebuildBonus()
            Case "my owner"
                MyBonus.TargetType = -1
                MyBonus.TargetName = "owner"
                MyBonus.TargetExt = ""
                MyBonus.TargetPrefix = ""
                MyBonus.TargetTag = "level"
                RebuildBonus()
            Case "my parent"
                MyBonus.TargetType = -3
                MyBonus.TargetName = "parent"
                MyBonus.TargetExt = ""
                MyBonus.TargetPrefix = ""
                MyBonus.TargetTag = "level"
                RebuildBonus()
            Case "child"
                MyBonus.TargetType = -4
                MyBonus.TargetName = "child"
                MyBonus.TargetExt = ""
                MyBonus.TargetPrefix = ""
                MyBonus.TargetTag = "level"
                RebuildBonus()
            Case "something else"
        End Select
    End Sub

    ''' <summary>
    ''' Reached from the "my trait" submenu, where each item carries its GCATrait in Tag. The trait
    ''' becomes the source, and its display string is added to the quick list so the next menu
    ''' offers it directly.
    ''' </summary>
    Private Sub FromTraitMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender Is Nothing Then Exit Sub
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim s As String

        Dim t As GCATrait = menu.Tag
        If t Is Nothing Then Exit Sub
        With MyBonus
            .FromType = t.ItemType
            .FromName = t.Name
            .FromExt = t.NameExt
            .FromPrefix = ReturnListPrefix(t.ItemType)
            s = ""
            ' This is the same format InitList uses, and it must end with the ReturnListNameNew
            ' suffix because the quick-pick handlers parse by that suffix.
            s = CombinedName(.FromName, .FromExt) & " [ " & ReturnListNameNew(.FromType) & " ]"

            If ListOfReferencedTraits.Contains(s) Then
            Else
                ListOfReferencedTraits.Add(s)
            End If

        End With
        RebuildBonus()
    End Sub

    ''' <summary>
    ''' Parses a quick-pick string back into a trait reference. It finds the list type whose " [
    ''' ListName ]" suffix ends the text, strips that suffix, and splits the rest into name and
    ''' extension. For example, text ending in "[ " plus ReturnListNameNew(3) plus " ]" sets
    ''' FromType to 3.
    ''' </summary>
    Private Sub FromQuickTraitMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String, t As String = "", u As String = ""

        If sender Is Nothing Then Exit Sub
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

        s = menu.Text.Trim

        If s = "" Then Exit Sub

        Dim s2 As String
        ' Types 1 to 12 are the range scanned here and in both trait submenus. If no suffix
        ' matches, the bonus is left unchanged and no rebuild or event happens.
        For i = 1 To 12
            s2 = "[ " & ReturnListNameNew(i) & " ]"

            If s.EndsWith(s2) Then
                s = RemoveFromEnd(s, s2, True).Trim
                SepNameAndExt(s, t, u)
                With MyBonus
                    .FromType = i
                    .FromName = t
                    .FromExt = u
                    .FromPrefix = ReturnListPrefix(i)
                End With
                RebuildBonus()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The same suffix parse as FromQuickTraitMenuItem_Click, except that the result is written
    ''' into the target fields instead of the source fields.
    ''' </summary>
    Private Sub AppliesToQuickTraitMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim s As String, t As String = "", u As String = ""

        If sender Is Nothing Then Exit Sub
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

        s = menu.Text.Trim

        If s = "" Then Exit Sub

        Dim s2 As String
        For i = 1 To 12
            s2 = "[ " & ReturnListNameNew(i) & " ]"

            If s.EndsWith(s2) Then
                s = RemoveFromEnd(s, s2, True).Trim
                SepNameAndExt(s, t, u)
                With MyBonus
                    .TargetType = i
                    .TargetName = t
                    .TargetExt = u
                    .TargetPrefix = ReturnListPrefix(i)
                End With
                RebuildBonus()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The target-side counterpart of FromTraitMenuItem_Click. The trait comes from the item's Tag
    ''' and its display string joins the quick list.
    ''' </summary>
    Private Sub AppliesToTraitMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender Is Nothing Then Exit Sub
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim s As String

        Dim t As GCATrait = menu.Tag
        If t Is Nothing Then Exit Sub
        With MyBonus
            .TargetType = t.ItemType
            .TargetName = t.Name
            .TargetExt = t.NameExt
            .TargetPrefix = ReturnListPrefix(t.ItemType)
            s = ""
            s = CombinedName(.TargetName, .TargetExt) & " [ " & ReturnListNameNew(.TargetType) & " ]"

            If ListOfReferencedTraits.Contains(s) Then
            Else
                ListOfReferencedTraits.Add(s)
            End If

        End With
        RebuildBonus()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Only signals the host; the bonus itself is not touched here.
        RaiseEvent DeleteMe(Me)
    End Sub
#End Region

#Region "Private Methods"
    Private Sub InitList()
        ' Resets the quick list for a newly assigned bonus. Only a positive TargetType, meaning a
        ' real trait list, is seeded. Special targets such as "me" (-2) or "owner" (-1) are not
        ' added.
        Dim c = Me.MyBonus
        If c Is Nothing Then Exit Sub

        BaseChar = RootOwnerChar(MyBonus)
        ListOfReferencedTraits = New List(Of String)
        With c
            If .TargetType > 0 Then
                ListOfReferencedTraits.Add(CombinedName(.TargetName, .TargetExt) & " [ " & ReturnListNameNew(.TargetType) & " ]")
            End If
        End With
    End Sub

    Private Sub RefreshForm()
        ' Redraws every label from the bonus, then sizes the panels and the control, then
        ' refreshes the preview. It does nothing when no bonus is assigned.
        If MyBonus Is Nothing Then Exit Sub
        Dim s As String
        With MyBonus
            'bblFrom
            If .IsGains Then
                ' The From label is shown only while gaining. In the giving form, the AppliesTo
                ' label names the other side instead.
                bblFrom.Visible = True
                bblFrom.Text = "from [color=green]" & CombinedName(.FromName, .FromExt) & " [ " & ReturnListNameNew(.FromType) & " ][/color]"
            Else
                bblFrom.Visible = False
            End If

            'txtBonus     
            txtBonus.Text = .FullBonusText


            'bblToFrom and bblGivesOrGains
            If .IsGains Then
                ' "to my" pairs with gaining and "to the" pairs with giving, keeping the label row
                ' readable as one sentence.
                bblToFrom.Text = "to my"
                bblGivesOrGains.Text = GivesGainsBBC(1)
            Else
                bblToFrom.Text = "to the"
                bblGivesOrGains.Text = GivesGainsBBC(0)
            End If

            'bblOf
            bblOf.Text = "of"

            'bblValue
            bblValue.Text = .BonusPart
            ' The width is read after the text is set, which relies on the label sizing itself to
            ' its text. Values wider than 150 pixels are replaced with a warning, and the full
            ' value stays visible in the text box.
            If bblValue.Width > 150 Then
                bblValue.Text = "[color=red]Too complex to show here![/color]"
            End If

            'bblFixedOrLeveled
            Select Case .BonusType
                ' Types 3 and 4 read as fixed. Every other value, including 1 and 2, reads as
                ' per-level.
                Case 3 : bblFixedOrLeveled.Text = FixedOrLeveledBBC(0)
                Case 4 : bblFixedOrLeveled.Text = FixedOrLeveledBBC(0)
                Case Else : bblFixedOrLeveled.Text = FixedOrLeveledBBC(1)
            End Select

            'bblAppliesTo
            If .IsGains Then
                ' When gaining, the target label and "of" are hidden, matching the preview, which
                ' words a gained bonus as going "to me".
                bblAppliesTo.Visible = False
                bblOf.Visible = False
            Else
                bblAppliesTo.Visible = True
                bblOf.Visible = True
                Select Case .TargetType
                    ' -2 and -1 use the fixed AppliesTo words, and 0 shows TargetName raw. Any
                    ' other type is shown with the same display format as the quick list.
                    Case -2 : bblAppliesTo.Text = AppliesTo(0)
                    Case -1 : bblAppliesTo.Text = AppliesTo(1)
                    Case 0 : bblAppliesTo.Text = .TargetName
                    Case Else : bblAppliesTo.Text = CombinedName(.TargetName, .TargetExt) & " [ " & ReturnListNameNew(.TargetType) & " ]"
                End Select
            End If

            'bblTargetTag
            If .TargetTag = "" Then
                ' An empty tag is displayed as "level".
                bblTargetTag.Text = "level"

            ElseIf .TargetTag = "level" Then
                bblTargetTag.Text = "level"
            ElseIf .TargetTag = "points" Then
                bblTargetTag.Text = "points"
            Else
                bblTargetTag.Text = "[color=green]" & .TargetTag & "[/color] tag"
            End If

            ' Each optional clause label is visible only while its text is non-empty.
            ' ShowButtonMenu reads these Visible flags to choose between add and remove, so
            ' RefreshForm must run after each change.
            If .OnlyIf <> "" Then
                bblOnlyIf.Visible = True
                bblOnlyIf.Text = "[color=blue]OnlyIf[/color] " & .OnlyIf

            Else
                bblOnlyIf.Visible = False
            End If

            If .Unless <> "" Then
                bblUnless.Visible = True
                bblUnless.Text = "[color=blue]Unless[/color] " & .Unless

            Else
                bblUnless.Visible = False
            End If

            If .ListAs <> "" Then
                bblListAs.Visible = True
                bblListAs.Text = "[color=blue]ListAs[/color] " & HiliteKeywords(.ListAs)

            Else
                bblListAs.Visible = False
            End If

            If .Notes <> "" Then
                bblWhen.Visible = True
                bblWhen.Text = "[color=blue]When[/color] " & .Notes

            Else
                bblWhen.Visible = False
            End If
            ' The label switches between singular and plural depending on whether there is one
            ' class or several.
            If .Classes.Count > 0 Then
                bblClass.Visible = True
                If .Classes.Count = 1 Then
                    bblClass.Text = "[color=blue]Class:[/color] " & MyBonus.ClassesToString
                Else
                    bblClass.Text = "[color=blue]Classes:[/color] " & MyBonus.ClassesToString
                End If

            Else
                bblClass.Visible = False
            End If
        End With

        ' Keeps the menu button the same height as the first label in the row.
        lblButton.Height = bblToFrom.Height

        ' The maximum width pins pnlHouse to the text box width so its contents wrap. The height
        ' then comes from the panel's preferred size at that width.
        pnlHouse.MaximumSize = New Size(txtBonus.Width, 0)
        pnlHouse.Size = New Size(txtBonus.Width, pnlHouse.PreferredSize.Height)

        ' Collects one help paragraph for each placeholder found in ListAs, matched
        ' case-insensitively and separated by [p]. For example, "%value% from %name%" produces two
        ' paragraphs, the %name% one first.
        s = ""
        With MyBonus
            If .ListAs.ToLower.Contains("%name%") Then
                s &= "%name% will be replaced by the name of the trait granting the bonus when shown in bonus listings. This ensures the name is always correct, even if you rename the granting trait." & "[p]"
            End If
            If .ListAs.ToLower.Contains("%value%") Then
                s &= "%value% will be replaced by the value of the bonus when shown in bonus listings." & "[p]"
            End If

            If .ListAs.ToLower.Contains("%stringvalue%") Then
                s &= "%stringvalue% will be replaced by the $ value of the bonus (used when a bonus assigns text rather than a number) when shown in bonus listings." & "[p]"
            End If
            If .ListAs.ToLower.Contains("%targetname%") Then
                s &= "%targetname% will be replaced by the name of the trait targeted by the bonus when shown in bonus listings." & "[p]"
            End If
            If .ListAs.ToLower.Contains("%targettag%") Then
                s &= "%targettag% will be replaced by the tag being targeted by the bonus when shown in bonus listings." & "[p]"
            End If


        End With

        ' With no help text, pnlInfo collapses to 1 pixel and is hidden. Otherwise the trailing
        ' [p] is dropped, the label is fitted to the panel width, and the panel grows to the
        ' label's height plus margins.
        If s = "" Then
            pnlInfo.Height = 1
            pnlInfo.Visible = False
        Else
            s = HiliteKeywords(s)
            s = RemoveFromEnd(s, "[p]", True)
            bblInfo.Width = pnlInfo.Width

            bblInfo.Text = s
            pnlInfo.Height = bblInfo.Height + bblInfo.Top + bblInfo.Margin.Bottom + pnlInfo.Margin.Bottom
            pnlInfo.Visible = True
        End If

        ' The control's height ends at the bottom of the last visible panel plus margins, so the
        ' host layout reflows whenever clauses or help appear or disappear.
        If pnlInfo.Visible Then
            pnlInfo.Top = pnlHouse.Bottom + pnlHouse.Margin.Bottom + pnlInfo.Margin.Top
            Me.Height = pnlInfo.Bottom + pnlInfo.Margin.Bottom + Me.Margin.Bottom
        Else
            Me.Height = pnlHouse.Bottom + pnlHouse.Margin.Bottom + Me.Margin.Bottom
        End If



        ' The preview is built last, from the bonus as it now stands.
        RefreshGenerates()
    End Sub
    ''' <summary>
    ''' Builds a one-line preview: the value, an optional "pts", then a direction phrase, finally
    ''' passed through the root trait's BonusListAsSpecialCaseSubs. For example, with Value -2,
    ''' Affects "points", an empty TargetTag, giving mode and a full text containing " to X", the
    ''' text is "-2pts to X" before substitution.
    ''' </summary>
    Private Sub RefreshGenerates()
        Dim s As System.Text.StringBuilder = New Text.StringBuilder
        Dim PP As New Parser, InstrB As Integer, Inst As Integer, t As String, t2 As String, Buffer As String = ""
        lblGenerate.Text = ""

        s.Clear()

        ' A string value takes priority over the number and is shown as it is.
        If MyBonus.StringValue <> "" Then
            s.Append(MyBonus.StringValue)
        Else
            ' The sign is always written, so 3 gives "+3", -3 gives "-3" and 0 gives "+0".
            If MyBonus.Value < 0 Then
                s.Append("-" & Math.Abs(MyBonus.Value))
            Else
                s.Append("+" & MyBonus.Value)
            End If
        End If

        If MyBonus.Affects = "points" AndAlso MyBonus.TargetTag = "" Then
            s.Append("pts")
        End If

        ' Gaining adds " to me::tag" only when a tag is set, then " gained from " and the source
        ' name.
        If MyBonus.IsGains Then
            t = ""
            If MyBonus.TargetTag <> "" Then
                t = " to me::" & MyBonus.TargetTag
            End If
            s.Append(t)

            t = CombinedName(MyBonus.FromName, MyBonus.FromExt)
            s.Append(" gained from " & t)
        Else
            Inst = 0
            t = ""
            t2 = ""
            ' In giving mode, the target text is whatever follows the first " to " found by the
            ' parser. The search runs on lower case, and the slice is taken from the original
            ' text; Inst + 4 skips the four characters of " to ". The fallback uses the text after
            ' the first space. If neither is found, t2 stays empty and the preview ends with " to
            ' ".
            InstrB = PP.InStrWithMatching(LCase(MyBonus.FullBonusText), " to ", ParserMatch.None, 1)

            If InstrB > 0 Then
                Inst = InstrB
                t = Trim(Strings.Left(MyBonus.FullBonusText, Inst - 1))
                t2 = Trim(Mid(MyBonus.FullBonusText, Inst + 4))
            Else
                InstrB = InStr(1, LCase(MyBonus.FullBonusText), " ")
                If InstrB Then
                    Inst = InstrB
                    t = Trim(Strings.Left(MyBonus.FullBonusText, Inst - 1))
                    t2 = Trim(Mid(MyBonus.FullBonusText, Inst + 1))
                End If
            End If

            s.Append(" to " & t2)
        End If

        ' The root trait applies its special-case substitutions to the preview, so the owner chain
        ' must lead to a trait.
        Dim R As GCATrait = RootOwnerItem(MyBonus.Owner)
        Buffer = s.ToString
        Buffer = R.BonusListAsSpecialCaseSubs(Buffer, MyBonus)

        lblGenerate.Text = Buffer
    End Sub
    ''' <summary>
    ''' A round trip from parts to text and back to parts makes the fields and the text agree before
    ''' the redraw. The event is then raised so the host sees the settled bonus.
    ''' </summary>
    Private Sub RebuildBonus(Optional ByVal DoNotTriggerEvent As Boolean = False)
        Dim s As String = ""
        s = MyBonus.TextFromBonusParts
        MyBonus.ResetBonusPartsFromText(s)
        RefreshForm()
        RaiseEvent BonusChanged(Me)
    End Sub

    ''' <summary>
    ''' Rebuilt on each show. For each clause, the item offers remove when the clause's label is
    ''' visible and add otherwise. Every item uses ButtonMenuItem_Click, which matches on these
    ''' exact texts.
    ''' </summary>
    Private Sub ShowButtonMenu()
        mnuButton.Items.Clear()
        Dim mi As ToolStripMenuItem

        If bblListAs.Visible Then
            mi = DirectCast(mnuButton.Items.Add("Remove the ListAs clause", New Bitmap(My.Resources.alpha_16_delete)), ToolStripMenuItem)
        Else
            mi = DirectCast(mnuButton.Items.Add("Add a ListAs clause", New Bitmap(My.Resources.alpha_16_plus)), ToolStripMenuItem)
        End If
        AddHandler mi.Click, AddressOf ButtonMenuItem_Click

        If bblWhen.Visible Then
            mi = DirectCast(mnuButton.Items.Add("Remove the When clause", New Bitmap(My.Resources.alpha_16_delete)), ToolStripMenuItem)
        Else
            mi = DirectCast(mnuButton.Items.Add("Add a When clause", New Bitmap(My.Resources.alpha_16_plus)), ToolStripMenuItem)
        End If
        AddHandler mi.Click, AddressOf ButtonMenuItem_Click

        If bblOnlyIf.Visible Then
            mi = DirectCast(mnuButton.Items.Add("Remove the OnlyIf clause", New Bitmap(My.Resources.alpha_16_delete)), ToolStripMenuItem)
        Else
            mi = DirectCast(mnuButton.Items.Add("Add an OnlyIf clause", New Bitmap(My.Resources.alpha_16_plus)), ToolStripMenuItem)
        End If
        AddHandler mi.Click, AddressOf ButtonMenuItem_Click

        If bblUnless.Visible Then
            mi = DirectCast(mnuButton.Items.Add("Remove the Unless clause", New Bitmap(My.Resources.alpha_16_delete)), ToolStripMenuItem)
        Else
            mi = DirectCast(mnuButton.Items.Add("Add an Unless clause", New Bitmap(My.Resources.alpha_16_plus)), ToolStripMenuItem)
        End If
        AddHandler mi.Click, AddressOf ButtonMenuItem_Click

        If bblClass.Visible Then
            mi = DirectCast(mnuButton.Items.Add("Remove the bonus classes", New Bitmap(My.Resources.alpha_16_delete)), ToolStripMenuItem)
        Else
            mi = DirectCast(mnuButton.Items.Add("Add bonus classes", New Bitmap(My.Resources.alpha_16_plus)), ToolStripMenuItem)
        End If
        AddHandler mi.Click, AddressOf ButtonMenuItem_Click

        mnuButton.Show(pnlHouse, lblButton.Left, lblButton.Bottom)
    End Sub
    ''' <summary>
    ''' The Class, Unless and OnlyIf menus are designer-built and are only positioned under their
    ''' labels here.
    ''' </summary>
    Private Sub ShowClassMenu()
        mnuClass.Show(pnlHouse, bblClass.Left, bblClass.Bottom)
    End Sub


    Private Sub ShowUnlessMenu()
        mnuUnless.Show(pnlHouse, bblUnless.Left, bblUnless.Bottom)
    End Sub
    Private Sub ShowOnlyIfMenu()
        mnuOnlyIf.Show(pnlHouse, bblOnlyIf.Left, bblOnlyIf.Bottom)
    End Sub
    ''' <summary>
    ''' Rebuilt on each show. "tag" gets a submenu of the library's target tags, each item carrying
    ''' its TargetTagRefItem in Tag and its description as the tooltip. When gaining, "level" is the
    ''' only top-level item left enabled.
    ''' </summary>
    Private Sub ShowTargetTagMenu()
        mnuTargetTag.Items.Clear()
        Dim mi As ToolStripMenuItem

        For Each s As String In TargetTag
            If s <> "" Then
                Select Case s
                    Case "tag"
                        mi = DirectCast(mnuTargetTag.Items.Add(s), ToolStripMenuItem)
                        Dim t As TargetTagRefItem, u As ToolStripMenuItem
                        For Each t In BaseChar.Library.AllTargetTags
                            u = CType(mi.DropDownItems.Add(t.Name), ToolStripMenuItem)
                            u.Tag = t
                            u.ToolTipText = t.Description
                            AddHandler u.Click, AddressOf TargetTagRefItemMenuItem_Click
                        Next

                    Case "-"
                        mnuTargetTag.Items.Add(s)
                    Case Else
                        mi = DirectCast(mnuTargetTag.Items.Add(s), ToolStripMenuItem)
                        AddHandler mi.Click, AddressOf TargetTagMenuItem_Click
                        If MyBonus.IsGains Then
                            If s = "level" Then
                            Else
                                mi.Enabled = False
                            End If
                        End If

                End Select
            End If
        Next
        mnuTargetTag.Show(pnlHouse, bblTargetTag.Left, bblTargetTag.Bottom)
    End Sub

    ''' <summary>
    ''' Rebuilt on each show from SomeValues. Separators are added without handlers, and "something
    ''' else" is shown disabled.
    ''' </summary>
    Private Sub ShowValueMenu()
        mnuSomeValues.Items.Clear()
        Dim mi As ToolStripMenuItem
        For Each s As String In SomeValues
            If s <> "" Then
                Select Case s
                    Case "something else"
                        mi = DirectCast(mnuSomeValues.Items.Add(s, New Bitmap(My.Resources.alpha_16_tools)), ToolStripMenuItem)
                        AddHandler mi.Click, AddressOf SomeValuesMenuItem_Click
                        mi.Enabled = False
                    Case "-"
                        mnuSomeValues.Items.Add(s)
                    Case Else
                        mi = DirectCast(mnuSomeValues.Items.Add(s), ToolStripMenuItem)
                        AddHandler mi.Click, AddressOf SomeValuesMenuItem_Click

                End Select

            End If
        Next
        mnuSomeValues.Show(pnlHouse, bblValue.Left, bblValue.Bottom)
    End Sub
    Private Sub ShowFixedOrLeveledMenu()
        ' Sets the item texts from the plain, trimmed array entries on each show.
        Me.AsAFixedValueToolStripMenuItem.Text = FixedOrLeveled(0).Trim
        Me.AsAPerlevelValueToolStripMenuItem.Text = FixedOrLeveled(1).Trim
        mnuFixedOrLeveled.Show(pnlHouse, bblFixedOrLeveled.Left, bblFixedOrLeveled.Bottom)
    End Sub

    Private Sub ShowGivesOrGainsMenu()
        ' The item texts come from GivesGains so that they match the indexes the label uses.
        ImGivingThisBonusToToolStripMenuItem.Text = GivesGains(0)
        ImGainingThisBonusFromToolStripMenuItem.Text = GivesGains(1)
        mnuGivesGains.Show(pnlHouse, bblGivesOrGains.Left, bblGivesOrGains.Bottom)
    End Sub

    ''' <summary>
    ''' Built fresh each time under a wait cursor: quick picks from ListOfReferencedTraits first, a
    ''' separator if there are any, then the AppliesTo entries. Under "my trait" there is one
    ''' submenu per type 1 to 12; a type with no traits is disabled, and traits carrying a "hide"
    ''' tag are skipped.
    ''' </summary>
    Private Sub ShowAppliesToMenu()
        Dim mi As ToolStripMenuItem, mi2 As ToolStripMenuItem, mi3 As ToolStripMenuItem
        Me.Cursor = Cursors.WaitCursor
        mnuAppliesTo.Items.Clear()
        For Each s As String In ListOfReferencedTraits
            If s <> "" Then

                mi = DirectCast(mnuAppliesTo.Items.Add(s), ToolStripMenuItem)
                AddHandler mi.Click, AddressOf AppliesToQuickTraitMenuItem_Click

            End If
        Next
        If ListOfReferencedTraits.Count > 0 Then
            mnuAppliesTo.Items.Add("-")
        End If
        For Each s As String In AppliesTo
            If s <> "" Then
                Select Case s
                    Case "something else"
                        mi = DirectCast(mnuAppliesTo.Items.Add(s, New Bitmap(My.Resources.alpha_16_tools)), ToolStripMenuItem)
                        AddHandler mi.Click, AddressOf AppliesToMenuItem_Click
                        mi.Enabled = False
                    Case "-"
                        mnuAppliesTo.Items.Add(s)
                    Case "my trait"
                        mi = DirectCast(mnuAppliesTo.Items.Add(s), ToolStripMenuItem)
                        mi.DropDownItems.Clear()
                        Dim lst2 As SortedTraitCollection
                        For j = 1 To 12
                            mi2 = DirectCast(mi.DropDownItems.Add(ReturnListNameNew(j)), ToolStripMenuItem)



                            lst2 = BaseChar.ItemsByType(j)


                            If lst2.Count = 0 Then
                                mi2.Enabled = False
                            Else
                                For Each c As GCATrait In lst2
                                    If c.TagItem("hide") = "" Then
                                        mi3 = DirectCast(mi2.DropDownItems.Add(c.FullNameTL), ToolStripMenuItem)
                                        mi3.Tag = c
                                        AddHandler mi3.Click, AddressOf AppliesToTraitMenuItem_Click
                                    End If

                                Next
                            End If

                        Next
                    Case Else
                        mi = DirectCast(mnuAppliesTo.Items.Add(s), ToolStripMenuItem)
                        AddHandler mi.Click, AddressOf AppliesToMenuItem_Click
                        ' "my owner" is offered only when the bonus belongs to a GCAModifier.
                        If s = "my owner" Then
                            If Not (TypeOf MyBonus.Owner Is GCAModifier) Then
                                mi.Visible = False
                            End If

                        End If
                        ' "me" is hidden while gaining or while the tag is level or points.
                        If s = "me" Then
                            If MyBonus.IsGains Then
                                mi.Visible = False
                            End If
                            If (MyBonus.TargetTag = "level") OrElse (MyBonus.TargetTag = "points") Then
                                mi.Visible = False
                            End If
                        End If
                        ' "my parent" is hidden when the owning trait has an empty ParentKey.
                        If s = "my parent" Then
                            If TypeOf MyBonus.Owner Is GCATrait Then
                                Dim k As GCATrait = MyBonus.Owner

                                If k.ParentKey = "" Then
                                    mi.Visible = False
                                End If
                            End If
                        End If

                End Select
            End If
        Next
        Me.Cursor = Cursors.Default
        mnuAppliesTo.Show(pnlHouse, bblAppliesTo.Left, bblAppliesTo.Bottom)
    End Sub

    ''' <summary>
    ''' Holds the From menu, which is created anew on each show; the previous instance is disposed
    ''' first.
    ''' </summary>
    Private localmenu As ContextMenuStrip
    ''' <summary>
    ''' Has the same structure as ShowAppliesToMenu, but its items write the source fields through
    ''' the From handlers, and its "something else" entry is added without a click handler.
    ''' </summary>
    Private Sub ShowFromMenu()
        Dim mi As ToolStripMenuItem, mi2 As ToolStripMenuItem, mi3 As ToolStripMenuItem
        Me.Cursor = Cursors.WaitCursor
        If localmenu IsNot Nothing Then localmenu.Dispose()
        localmenu = New ContextMenuStrip
        localmenu.Items.Clear()
        For Each s As String In ListOfReferencedTraits
            If s <> "" Then

                mi = DirectCast(localmenu.Items.Add(s), ToolStripMenuItem)
                AddHandler mi.Click, AddressOf FromQuickTraitMenuItem_Click

            End If
        Next
        If ListOfReferencedTraits.Count > 0 Then
            localmenu.Items.Add("-")
        End If
        For Each s As String In Froms
            If s <> "" Then
                Select Case s
                    Case "-"
                        localmenu.Items.Add(s)
                    Case "my trait"
                        mi = DirectCast(localmenu.Items.Add(s), ToolStripMenuItem)
                        mi.DropDownItems.Clear()
                        Dim lst2 As SortedTraitCollection
                        For j = 1 To 12

                            mi2 = DirectCast(mi.DropDownItems.Add(ReturnListNameNew(j)), ToolStripMenuItem)


                            lst2 = BaseChar.ItemsByType(j)

                            If lst2.Count = 0 Then
                                mi2.Enabled = False
                            Else
                                For Each c As GCATrait In lst2
                                    If c.TagItem("hide") = "" Then
                                        mi3 = DirectCast(mi2.DropDownItems.Add(c.FullNameTL), ToolStripMenuItem)
                                        mi3.Tag = c
                                        AddHandler mi3.Click, AddressOf FromTraitMenuItem_Click
                                    End If

                                Next
                            End If
                        Next

                    Case Else
                        mi = DirectCast(localmenu.Items.Add(s), ToolStripMenuItem)

                End Select
            End If
        Next
        Me.Cursor = Cursors.Default
        localmenu.Show(pnlHouse, bblFrom.Left, bblFrom.Bottom)
    End Sub
    ''' <summary>
    ''' Each Remove helper clears one clause and rebuilds. They are shared by the left-image clicks
    ''' and the button menu.
    ''' </summary>
    Private Sub RemoveOnlyIf()
        MyBonus.OnlyIf = ""
        RebuildBonus()
    End Sub
    Private Sub RemoveUnless()
        MyBonus.Unless = ""
        RebuildBonus()
    End Sub
    Private Sub RemoveClass()
        MyBonus.CreateClasses("")
        RebuildBonus()
    End Sub
    Private Sub RemoveListAs()
        MyBonus.ListAs = ""
        RebuildBonus()
    End Sub
    Private Sub RemoveWhen()
        MyBonus.Notes = ""
        RebuildBonus()
    End Sub

    ''' <summary>
    ''' Strips known formatting tags by removing the first occurrence of each tag it meets. Unknown
    ''' bracketed text is kept by stepping past its "[". Tracing "[b]Hi[/b] [x]": "[b]" is removed,
    ''' then "[/b]", then "[x]" is skipped, which gives "Hi [x]". The prefix tests for font, size,
    ''' color, shade and hilite compare case-sensitively.
    ''' </summary>
    Private Function RemoveBBCodes(ByVal Text As String) As String
        Dim bbcodestart As Integer = InStr(Text, "["), bbcodeend As Integer, bbcode As String
        Do While bbcodestart > 0
            ' An opening bracket without a closing one ends the scan and leaves the rest of the
            ' text as it is.
            bbcodeend = InStr(bbcodestart + 1, Text, "]")
            If bbcodeend > 0 Then
                bbcode = Mid(Text, bbcodestart, bbcodeend - bbcodestart + 1)
                Select Case bbcode.ToLower
                    Case "[p]" : Text = Replace(Text, bbcode, "", 1, 1)
                    Case "[tab]" : Text = Replace(Text, bbcode, "", 1, 1)
                    Case "[b]", "[/b]", "[i]", "[/i]", "[u]", "[/u]", "[/font]", "[/size]", "[/color]" : Text = Replace(Text, bbcode, "", 1, 1)
                    Case "[/shade]", "[/hilite]" : Text = Replace(Text, bbcode, "", 1, 1)
                    Case Else

                        If Strings.Left(bbcode, 6) = "[font=" Then
                            Text = Replace(Text, bbcode, "", 1, 1)
                        ElseIf Strings.Left(bbcode, 6) = "[size=" Then
                            Text = Replace(Text, bbcode, "", 1, 1)
                        ElseIf Strings.Left(bbcode, 7) = "[color=" Then
                            Text = Replace(Text, bbcode, "", 1, 1)
                        ElseIf Strings.Left(bbcode, 7) = "[shade=" Then
                            Text = Replace(Text, bbcode, "", 1, 1)
                        ElseIf Strings.Left(bbcode, 8) = "[hilite=" Then
                            Text = Replace(Text, bbcode, "", 1, 1)
                        Else
                            bbcodestart += 1
                        End If

                End Select
            Else
                Exit Do
            End If
            bbcodestart = InStr(bbcodestart, Text, "[")
        Loop
        Return Text
    End Function
    ''' <summary>
    ''' Wraps each ListAs placeholder in hilite tags for the ListAs label and the help text. Because
    ''' "%stringvalue%" does not contain "%value%", the wraps never overlap.
    ''' </summary>
    Private Function HiliteKeywords(ByVal Text As String) As String
        Dim Cbhilite As String
        Dim Chilite As String
        Dim Chilite2 As String

        Cbhilite = "&3000FF00"
        Chilite = "[hilite=" & Cbhilite & "]"
        Chilite2 = "[/hilite]"
        ReplaceAll(Text, "%name%", Chilite & "%name%" & Chilite2)
        ReplaceAll(Text, "%value%", Chilite & "%value%" & Chilite2)

        ReplaceAll(Text, "%stringvalue%", Chilite & "%stringvalue%" & Chilite2)
        ReplaceAll(Text, "%targetname%", Chilite & "%targetname%" & Chilite2)
        ReplaceAll(Text, "%targettag%", Chilite & "%targettag%" & Chilite2)
        Return Text
    End Function
#End Region

End Class
