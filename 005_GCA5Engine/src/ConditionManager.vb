''' <summary>
''' Tracks damage and fatigue taken by a character and works out which injury conditions apply and
''' how they change the character's attributes, Move and Dodge. Initialize builds the condition list
''' and a TraitTracking entry for each attribute and visible move trait found on the character.
''' Every change to damage or fatigue runs Calculate. Calculate re-solves each tracked trait's base
''' expression, derives remaining HP and FP, tests each condition's Requires expression and turns
''' its Apply statements into bonuses on the tracked current values. The tracked entries and the
''' condition list are rebuilt whenever the character is replaced.
''' </summary>
Public Class ConditionManager
  Private MyChar As GCACharacter
  ''' <summary>
  ''' Running totals; only the Set accessors, ApplyDamage/ApplyFatigue and the Clear methods change
  ''' them, and most of those then call Calculate.
  ''' </summary>
  Private MyDamageTaken As Integer = 0
  Private MyFatigueTaken As Integer = 0
  ''' <summary>
  ''' Derived in Calculate as the solved Hit Points or Fatigue Points score minus the damage or
  ''' fatigue taken, then substituted into condition text.
  ''' </summary>
  Private MyHitPointsRemaining As Integer = 0
  Private MyFatiguePointsRemaining As Integer = 0
  ''' <summary>
  ''' TraitTracking entries keyed by lowercased trait name, so one entry per name.
  ''' </summary>
  Private WorkingTraits As New Collection
  ''' <summary>
  ''' Move trait names, keyed by their lowercase form so Contains can test a lowercased trait name.
  ''' </summary>
  Private KnownMoves As New Collection
  Private MyConditions As New Collection

  ''' <summary>
  ''' A Requires expression, an Apply list of comma-separated bonus statements and display text, all
  ''' holding %...% placeholders that are filled in per calculation.
  ''' </summary>
  Public Class Condition
    Public Property Name As String = ""
    Public Property Requires As String = ""
    Public Property Apply As String = ""
    Public Property Text As String = ""
  End Class

  ''' <summary>
  ''' Pairs a character trait with solver expressions for its base and max values and the working
  ''' values Calculate adjusts.
  ''' </summary>
  Public Class TraitTracking
    Public Property Name As String = ""
    Public Property BaseValue As String = ""
    Public Property CurrentValue As Double = 0
    Public Property SourceTrait As GCATrait

    ''' <summary>
    ''' Only move entries set the Max and Target fields; the others leave them empty.
    ''' </summary>
    Public Property BaseValueMax As String = ""
    Public Property CurrentValueMax As Double = 0

    Public Property Target As String = ""
    Public Property TargetMax As String = ""

    ''' <summary>
    ''' Lowercased so the key matches the Mover.ToLower lookups in Calculate.
    ''' </summary>
    Public Function CollectionKey() As String
      Return Name.ToLower
    End Function
  End Class

  ''' <summary>
  ''' Assigning a character rebuilds all tracked traits and conditions for it, but does not run
  ''' Calculate.
  ''' </summary>
  Public Property Character As GCACharacter
    Get
      Return MyChar
    End Get
    Set(value As GCACharacter)
      MyChar = value
      Initialize()
    End Set
  End Property

  ''' <summary>
  ''' Setting the total replaces it outright and recalculates; ApplyDamage adds to it instead.
  ''' </summary>
  Public Property DamageTaken As Integer
    Get
      Return MyDamageTaken
    End Get
    Set(value As Integer)
      MyDamageTaken = value
      Calculate()
    End Set
  End Property

  Public Property FatigueTaken As Integer
    Get
      Return MyFatigueTaken
    End Get
    Set(value As Integer)
      MyFatigueTaken = value
      Calculate()
    End Set
  End Property

  ''' <summary>
  ''' Trims the text, then fills the HP, FP and damage placeholders, including their short aliases,
  ''' from the values Calculate last derived; empty or all-blank text returns at once as an empty
  ''' string.
  ''' </summary>
  Private Function ConditionStandardSubstitutions(value As String) As String
    Dim Workstring As String = value.Trim()
    If Workstring = "" Then Return Workstring
    ReplaceAll(Workstring, "%HitPointsRemaining%", MyHitPointsRemaining.ToString())
    ReplaceAll(Workstring, "%FatiguePointsRemaining%", MyFatiguePointsRemaining.ToString())
    ReplaceAll(Workstring, "%HPRemaining%", MyHitPointsRemaining.ToString())
    ReplaceAll(Workstring, "%FPRemaining%", MyFatiguePointsRemaining.ToString())
    ReplaceAll(Workstring, "%HPLeft%", MyHitPointsRemaining.ToString())
    ReplaceAll(Workstring, "%FPLeft%", MyFatiguePointsRemaining.ToString())
    ReplaceAll(Workstring, "%DamageTaken%", MyDamageTaken.ToString())
    Return Workstring
  End Function

  ''' <summary>
  ''' Clears all three collections first, so calling it again does not cause duplicate-key errors on
  ''' Add.
  ''' </summary>
  Private Sub Initialize()
    KnownMoves.Clear()
    MyConditions.Clear()
    WorkingTraits.Clear()

    ' Without a character there are no traits to look up, so the collections stay empty and
    ' Calculate does nothing.
    If MyChar Is Nothing Then Return

    KnownMoves.Add("Air Move", "Air Move".ToLower)
    KnownMoves.Add("Brachiation Move", "Brachiation Move".ToLower)
    KnownMoves.Add("Ground Move", "Ground Move".ToLower)
    KnownMoves.Add("Jump Move", "Jump Move".ToLower)
    KnownMoves.Add("Space Move", "Space Move".ToLower)
    KnownMoves.Add("TK Move", "TK Move".ToLower)
    KnownMoves.Add("Tunneling Move", "Tunneling Move".ToLower)
    KnownMoves.Add("Water Move", "Water Move".ToLower)

    ' The conditions run in the order they are added here.
    Dim TempCondition As New Condition
    TempCondition.Name = "1/3 HP"
    ' Example: 12 Hit Points and 9 damage gives 3 remaining, so the test becomes 3 < 12/3, which
    ' holds and makes the condition apply.
    TempCondition.Requires = "%HitPointsRemaining% < ""ST:Hit Points""/3"
    ' The #actual tags send these statements into the VirtualBonuses list in Calculate rather than
    ' applying them as bonuses.
    TempCondition.Apply = "-@int(%Move%/2) to %MoveTrait% #actual, -@int(%MoveMax%/2) to %MoveTraitMax% #actual, -@int(%Dodge%/2) to ST:Dodge #actual"
    TempCondition.Text = "Less than 1/3 HP left halves current Move and Dodge scores."
    MyConditions.Add(TempCondition)

    TempCondition = New Condition
    TempCondition.Name = "1/3 FP"
    TempCondition.Requires = "%FatiguePointsRemaining% < ""ST:Fatigue Points""/3"
    TempCondition.Apply = "-@int(%Move%/2) to %MoveTrait% #actual, -@int(%MoveMax%/2) to %MoveTraitMax% #actual, -@int(%Dodge%/2) to ST:Dodge #actual"
    TempCondition.Text = "Less than 1/3 FP left halves current Move and Dodge scores."
    MyConditions.Add(TempCondition)

    TempCondition = New Condition
    TempCondition.Name = "Shock"
    TempCondition.Requires = "%DamageTaken% > 0"
    ' Example: 6 damage gives @min(6, 4) = 4, so DX and IQ each take -4; the #virtual tag is
    ' stripped and the bonus is applied to the tracked values.
    TempCondition.Apply = "-@min(%DamageTaken%, 4) to ST:DX #virtual, -@min(%DamageTaken%, 4) to ST:IQ #virtual"
    TempCondition.Text = "$eval(@min(%DamageTaken%, 4)) to DX and IQ. Affects attack rolls, recovery from Mental Stun, all other DX and IQ rolls. Does not affect any active defense roll, any resistance roll, DX rolls to remain standing after Knockback, if that wound caused the Knockback."
    MyConditions.Add(TempCondition)

    TempCondition = New Condition
    TempCondition.Name = "Testing 1/3 HP #Virtual"
    TempCondition.Requires = "%HitPointsRemaining% < ""ST:Hit Points""/3"
    ' Without #actual or #virtual tags these statements take the Bonus path in Calculate and
    ' change the tracked Move and Dodge values.
    TempCondition.Apply = "-@int(%Move%/2) to %MoveTrait%, -@int(%MoveMax%/2) to %MoveTraitMax%, -@int(%Dodge%/2) to ST:Dodge"
    TempCondition.Text = "Less than 1/3 HP left halves current Move and Dodge scores."
    MyConditions.Add(TempCondition)

    Dim TempString As String
    Dim TrackingItem As TraitTracking

    TrackingItem = New TraitTracking
    TrackingItem.Name = "ST"
    TrackingItem.BaseValue = "ST:ST::score"
    ' An attribute missing from the character gets no entry, so later lookups by that name find
    ' nothing.
    Dim TempTrait As GCATrait = MyChar.ItemByNameAndExt(TrackingItem.Name, 1, 0)
    If TempTrait IsNot Nothing Then
      TrackingItem.SourceTrait = TempTrait
      WorkingTraits.Add(TrackingItem, TrackingItem.CollectionKey)
    End If

    TrackingItem = New TraitTracking
    TrackingItem.Name = "DX"
    TrackingItem.BaseValue = "ST:DX::score"
    TempTrait = MyChar.ItemByNameAndExt(TrackingItem.Name, 1, 0)
    If TempTrait IsNot Nothing Then
      TrackingItem.SourceTrait = TempTrait
      WorkingTraits.Add(TrackingItem, TrackingItem.CollectionKey)
    End If

    TrackingItem = New TraitTracking
    TrackingItem.Name = "IQ"
    TrackingItem.BaseValue = "ST:IQ::score"
    TempTrait = MyChar.ItemByNameAndExt(TrackingItem.Name, 1, 0)
    If TempTrait IsNot Nothing Then
      TrackingItem.SourceTrait = TempTrait
      WorkingTraits.Add(TrackingItem, TrackingItem.CollectionKey)
    End If

    TrackingItem = New TraitTracking
    TrackingItem.Name = "HT"
    TrackingItem.BaseValue = "ST:HT::score"
    TempTrait = MyChar.ItemByNameAndExt(TrackingItem.Name, 1, 0)
    If TempTrait IsNot Nothing Then
      TrackingItem.SourceTrait = TempTrait
      WorkingTraits.Add(TrackingItem, TrackingItem.CollectionKey)
    End If

    TrackingItem = New TraitTracking
    TrackingItem.Name = "Hit Points"
    TrackingItem.BaseValue = "ST:Hit Points::score"
    TempTrait = MyChar.ItemByNameAndExt(TrackingItem.Name, 1, 0)
    If TempTrait IsNot Nothing Then
      TrackingItem.SourceTrait = TempTrait
      WorkingTraits.Add(TrackingItem, TrackingItem.CollectionKey)
    End If

    TrackingItem = New TraitTracking
    TrackingItem.Name = "Fatigue Points"
    TrackingItem.BaseValue = "ST:Fatigue Points::score"
    TempTrait = MyChar.ItemByNameAndExt(TrackingItem.Name, 1, 0)
    If TempTrait IsNot Nothing Then
      TrackingItem.SourceTrait = TempTrait
      WorkingTraits.Add(TrackingItem, TrackingItem.CollectionKey)
    End If

    TrackingItem = New TraitTracking
    TrackingItem.Name = "Dodge"
    ' Dodge's base subtracts the character's encumbrance level, so %dodge% in an Apply statement
    ' expands to this whole expression.
    TrackingItem.BaseValue = "(ST:Dodge::score - char::enclevel)"
    TempTrait = MyChar.ItemByNameAndExt(TrackingItem.Name, 1, 0)
    If TempTrait IsNot Nothing Then
      TrackingItem.SourceTrait = TempTrait
      WorkingTraits.Add(TrackingItem, TrackingItem.CollectionKey)
    End If

    ' Only move traits present on the character and not hidden get entries; each solves basescore
    ' as current Move and score as max Move.
    For Each TempString In KnownMoves
      TempTrait = MyChar.ItemByNameAndExt(TempString, 1, 0)
      If TempTrait IsNot Nothing AndAlso ValidTrait(TempTrait) Then
        TrackingItem = New TraitTracking
        TrackingItem.Name = TempString
        TrackingItem.SourceTrait = TempTrait
        TrackingItem.BaseValue = "{ST:" & TempString & "::basescore}"
        TrackingItem.BaseValueMax = "{ST:" & TempString & "::score}"
        TrackingItem.Target = "{ST:" & TempString & "::basescore}"
        TrackingItem.TargetMax = "{ST:" & TempString & "::score}"
        WorkingTraits.Add(TrackingItem, TrackingItem.CollectionKey)
      End If
    Next

  End Sub

  ''' <summary>
  ''' Any non-empty "hide" tag excludes the trait from tracking.
  ''' </summary>
  Private Function ValidTrait(curItem As GCATrait) As Boolean
    If curItem.TagItem("hide") <> "" Then Return False
    Return True
  End Function

  Public Sub ApplyDamage(value As Integer)
    MyDamageTaken += value
    Calculate()
  End Sub

  ''' <summary>
  ''' Adds to the running fatigue total, so negative values reduce it.
  ''' </summary>
  Public Sub ApplyFatigue(value As Integer)
    MyFatigueTaken += value
    Calculate()
  End Sub

  Public Sub ClearDamage()
    MyDamageTaken = 0
    Calculate()
  End Sub

  Public Sub ClearFatigue()
    MyFatigueTaken = 0
    Calculate()
  End Sub

  ''' <summary>
  ''' Resets both totals without calling Calculate, so the derived remaining values keep their last
  ''' figures until the next recalculation.
  ''' </summary>
  Public Sub Clear()
    MyDamageTaken = 0
    MyFatigueTaken = 0
    'Clear the rest
    ClearStatuses()
  End Sub

  Public Sub ClearStatuses()

  End Sub

  ''' <summary>
  ''' Stores the character directly and builds the tracking data.
  ''' </summary>
  Public Sub New(OwningChar As GCACharacter)
    MyChar = OwningChar
    Initialize()
  End Sub

  ''' <summary>
  ''' With no character, Initialize only empties the collections.
  ''' </summary>
  Public Sub New()
    Initialize()
  End Sub

  Public Sub Calculate()
    ' Returns before PushIndent, so indent push and pop stay paired.
    If MyChar Is Nothing Then Return

    PushIndent()

    Dim TempValue As Double
    Dim WorkString As String
    Dim TrackingItem As TraitTracking

    'Get starting values for the calculation
    For Each TrackingItem In WorkingTraits
      TrackingItem.CurrentValue = Solver(TrackingItem.BaseValue, TrackingItem.SourceTrait)
      TrackingItem.CurrentValueMax = Solver(TrackingItem.BaseValueMax, TrackingItem.SourceTrait)
    Next

    ' Collection keys match without regard to case, so this finds the entry stored as "hit
    ' points".
    If WorkingTraits.Contains("Hit Points") Then
      TrackingItem = CType(WorkingTraits("Hit Points"), TraitTracking)
      MyHitPointsRemaining = CInt(TrackingItem.CurrentValue) - MyDamageTaken
    End If

    If WorkingTraits.Contains("Fatigue Points") Then
      TrackingItem = CType(WorkingTraits("Fatigue Points"), TraitTracking)
      MyFatiguePointsRemaining = CInt(TrackingItem.CurrentValue) - MyFatigueTaken
    End If

    Dim VirtualBonuses As New Collection
    For Each CurCondition As Condition In MyConditions
      Notify(CurCondition.Name, Priority.Blue)

      'Determine applicability
      WorkString = CurCondition.Requires
      Notify(":" & WorkString, Priority.None)

      WorkString = ConditionStandardSubstitutions(WorkString)
      Notify(":" & WorkString, Priority.None)

      ' Any nonzero result counts as the condition applying.
      TempValue = Solver(WorkString, MyChar)
      Notify(":" & TempValue.ToString, Priority.None)

      If TempValue = 0 Then
        'It doesn't apply
        Notify("Does not apply.", Priority.Green)
        Continue For
      Else
        Notify("Condition applies.", Priority.Red)
      End If
      Notify(CurCondition.Name, Priority.None)
      Notify(CurCondition.Text, Priority.None)

      'We have multiple statements. Let's process it!
      Dim StatementArray() As String = ParseArray(CurCondition.Apply, ",", ParserMatch.BracesParensQuotes)
      ' Statements are handled in the loop that follows.
      For Each WorkString In StatementArray
      Next

      'First screen of the statement. Lots o' substitutions.
      Dim Temp As New Collection
      Dim TempString As String
      For Each WorkString In StatementArray
        If WorkString = "" Then Continue For

        'Build substitution for dodge

        If WorkingTraits.Contains("dodge") Then
          TrackingItem = CType(WorkingTraits("dodge"), TraitTracking)
          ReplaceAll(WorkString, "%dodge%", TrackingItem.BaseValue)
        End If

        ' A statement naming a move placeholder is copied once per tracked move, each copy filled
        ' with that move's expressions and targets; with no moves tracked the statement is
        ' dropped.
        If InStr(WorkString.ToLower, "%move%") > 0 OrElse InStr(WorkString.ToLower, "%movemax%") > 0 Then
          For Each Mover As String In KnownMoves
            If WorkingTraits.Contains(Mover.ToLower) Then
              TrackingItem = CType(WorkingTraits(Mover.ToLower), TraitTracking)

              TempString = WorkString
              ReplaceAll(TempString, "%move%", TrackingItem.BaseValue)
              ReplaceAll(TempString, "%movemax%", TrackingItem.BaseValueMax)
              ReplaceAll(TempString, "%movetrait%", TrackingItem.Target)
              ReplaceAll(TempString, "%movetraitmax%", TrackingItem.TargetMax)
              Temp.Add(TempString)
            End If
          Next
        Else
          Temp.Add(WorkString)
        End If
      Next

      For Each WorkString In Temp
        If WorkString = "" Then Continue For
        ' Statements marked #actual are stripped of the tag and kept in VirtualBonuses; they do
        ' not change tracked values.
        If InStr(WorkString, "#actual") > 0 Then
          'Strip to permanent
          ReplaceAll(WorkString, "#actual", "")
          'The statement applies
          VirtualBonuses.Add(WorkString)

        Else
          ' Everything else, with any #virtual tag removed, becomes a Bonus owned by the character
          ' and is tested against each tracked trait.
          ReplaceAll(WorkString, "#virtual", "")
          Dim TempBonus As Bonus

          TempBonus = New Bonus
          TempBonus.Owner = MyChar
          TempBonus.CreateBonusFromText(WorkString)
          'Now we see if it applies, and if it does... make the change.
          For Each curtrait As TraitTracking In WorkingTraits
            ' Each tracked trait that the bonus targets is updated in turn.
            If curtrait.SourceTrait.BonusAppliesByRef(TempBonus) Then
              If KnownMoves.Contains(curtrait.Name.ToLower) Then
                Select Case TempBonus.TargetTag  'basescore, score, max points, spirit points, max spirit points
                  'ok, it's a move.
                  Case "basescore"
                    curtrait.CurrentValue += TempBonus.Value
                    WorkString = (curtrait.CurrentValue).ToString & "" & MyChar.EncumbranceMoveAdjustment()
                    curtrait.CurrentValue = CInt(Solver(WorkString, curtrait.SourceTrait))
                  Case Else
                    curtrait.CurrentValueMax += TempBonus.Value
                    WorkString = (curtrait.CurrentValueMax).ToString & "" & MyChar.EncumbranceMoveAdjustment()
                    curtrait.CurrentValueMax = CInt(Solver(WorkString, curtrait.SourceTrait))
                End Select
              Else
                'Not a move
                curtrait.CurrentValue += TempBonus.Value
              End If
            End If
          Next
        End If
      Next
    Next

    For Each curtrait As TraitTracking In WorkingTraits

    Next
    ' Pairs with the PushIndent at the top of Calculate.
    PopIndent()
  End Sub
End Class
