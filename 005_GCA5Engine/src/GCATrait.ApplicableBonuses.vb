' Computes how much a trait's bonuses change its level, its point cost, or a named target tag, and
' appends one readable line per contribution to BonusListCollection. The level and points
' functions run the same pipeline: pick qualifying entries from AffectedByBonuses, gather the
' bonus classes those entries name, drop classes the owner does not define for that kind of value,
' trim each class's members by its stacking and Best/Worst rules, compute UpTo/DownTo corrections,
' then sum what survives. The level function also adds the owner's defense bonus to the block,
' dodge and parry stats. None of these functions clears BonusListCollection, so the caller's call
' order decides what the listing holds. The mode overloads look up the mode with Modes.Mode and
' pass it to the matching overload.
Imports System.ComponentModel

Partial Public Class GCATrait

    'Simple Properties

    Public Function CalcApplicableSysBonus() As Double
        ' Returns the total level bonus. BonusList holds the qualifying bonuses, keyed by
        ' CollectionKey, and shrinks as class rules exclude members. ClassList holds each class
        ' name once, keyed by the name itself, so it can be removed by name later.
        Dim tmp As Double
        Dim ClassList As Collection
        Dim BonusList As New Collection
        ClassList = New Collection
        Dim BestBonus As Bonus
        Dim BestValue As Double, ClassAdjust As Double
        Dim ClassMessages As Collection
        Dim ClassTotal As Double
        Dim CurBonus As Bonus
        Dim CurClass As BonusClass
        Dim RootItem As GCATrait
        Dim RemoveList As Collection
        Dim tmpClass As String, RuleText As String, BonusText As String
        Dim TotalBonus As Double = 0
        Dim SortedBonuses As Collection, SortedValues As Collection
        Dim Inserted As Boolean
        Dim i As Integer, j As Integer, k As Integer, DB As Integer

        ' A bonus qualifies only if its BonusType is 1 or 3, it affects "level", it is not flagged
        ' IgnoreMe, and BonusExceptionApplies does not reject it.
        For Each CurBonus In AffectedByBonuses
            With CurBonus
                If .BonusType = 1 OrElse .BonusType = 3 Then
                    If .Affects = "level" AndAlso Not .IgnoreMe Then
                        If BonusExceptionApplies(CurBonus) Then
                            Continue For
                        End If
                        ' For a skill with no points and no base level, collection stops at the
                        ' first qualifying bonus. That bonus and every later one stay out of
                        ' BonusList, but bonuses gathered before it are still summed below.
                        If Points = 0 AndAlso BaseLevel = 0 AndAlso ItemType = TraitTypes.Skills Then
                            TotalBonus = 0
                            Exit For
                        End If
                        ' Adding a second bonus with the same CollectionKey raises an error. Every
                        ' later removal relies on this key being unique.
                        BonusList.Add(CurBonus, CurBonus.CollectionKey)
                        If CurBonus.Classes.Count > 0 Then
                            For Each tmpClass In CurBonus.Classes
                                If Not ClassList.Contains(tmpClass) Then
                                    ClassList.Add(tmpClass, tmpClass)
                                End If
                            Next
                        End If
                    End If
                End If
            End With
        Next

        RemoveList = New Collection
        BestBonus = Nothing
        RuleText = "Use Best 1"
        ClassAdjust = 0
        ClassMessages = New Collection
        ' Class rules run only when the owner defines at least one bonus class. Otherwise every
        ' collected bonus counts in full and ClassAdjust stays 0.
        If MyOwner.BonusClasses.Count > 0 Then
            RemoveList = New Collection
            ' Class names the owner does not define, or whose classes do not affect Levels, are
            ' gathered first and then removed by name. After this, every name left in ClassList
            ' can be looked up in MyOwner.BonusClasses without failing.
            For Each tmpClass In ClassList
                If MyOwner.BonusClasses.Contains(tmpClass) Then
                    CurClass = MyOwner.BonusClasses(tmpClass)
                    If CurClass.Affects <> BonusClassAffects.Levels Then
                        RemoveList.Add(tmpClass)
                    End If
                Else
                    RemoveList.Add(tmpClass)
                End If
            Next
            If RemoveList.Count > 0 Then
                For Each tmpClass In RemoveList
                    ClassList.Remove(tmpClass)
                Next
            End If

            ' Classes are processed in the order they were first seen. A bonus removed by one
            ' class is gone from BonusList, so later classes that share it no longer consider it.
            For Each tmpClass In ClassList
                CurClass = MyOwner.BonusClasses(tmpClass)
                If CurClass.Stacks Then
                    ' A stacking class with a Best or Worst count keeps several members. Its
                    ' members are first insertion-sorted by Value in descending order, with
                    ' SortedValues kept in parallel with SortedBonuses.
                    If CurClass.WorstValue <> 0 OrElse CurClass.BestValue <> 0 Then
                        SortedValues = New Collection
                        SortedBonuses = New Collection
                        For Each CurBonus In BonusList
                            If CurBonus.Classes.Contains(tmpClass) Then
                                If SortedBonuses.Count = 0 Then
                                    SortedValues.Add(CurBonus.Value)
                                    SortedBonuses.Add(CurBonus)
                                Else
                                    Inserted = False
                                    ' The new bonus goes before the first strictly smaller value,
                                    ' so equal values keep the order they were met in. For
                                    ' example, values 2, 5, 3 produce the order 5, 3, 2.
                                    For i = 1 To SortedBonuses.Count
                                        If CurBonus.Value > SortedValues(i) Then
                                            Inserted = True
                                            SortedValues.Add(CurBonus.Value, Before:=i)
                                            SortedBonuses.Add(CurBonus, Before:=i)
                                            Exit For
                                        End If
                                    Next
                                    If Not Inserted Then
                                        SortedValues.Add(CurBonus.Value)
                                        SortedBonuses.Add(CurBonus)
                                    End If
                                End If
                            End If
                        Next
                        RemoveList = New Collection
                        ' Worst N takes precedence over Best and keeps the last N entries, which
                        ' are the smallest. With sorted values 5, 3, 2 and Worst 1, the first 3 −
                        ' 1 = 2 entries (5 and 3) are removed. If N is at least the count, nothing
                        ' is removed.
                        If CurClass.WorstValue <> 0 Then
                            RuleText = "Use Worst " & CurClass.WorstValue
                            If CurClass.WorstValue < SortedBonuses.Count Then
                                For j = 1 To SortedBonuses.Count - CurClass.WorstValue
                                    RemoveList.Add(SortedBonuses(j))
                                Next
                            End If
                        Else
                            ' Best N keeps the first N entries. With 5, 3, 2 and Best 2, it
                            ' removes entry 3 (the value 2).
                            RuleText = "Use Best " & CurClass.BestValue
                            If CurClass.BestValue < SortedBonuses.Count Then
                                For k = CurClass.BestValue + 1 To SortedBonuses.Count
                                    RemoveList.Add(SortedBonuses(k))
                                Next
                            End If
                        End If
                        If RemoveList.Count > 0 Then
                            ' The exclusion note is added before any bonus lines, so it appears
                            ' ahead of the surviving bonuses in the listing.
                            BonusListCollection.Add(FormatString("BonusClass '{0}' rules excluded some bonuses ({1}).", CurClass.Name, RuleText), "")
                            For Each CurBonus In RemoveList
                                BonusList.Remove(CurBonus.CollectionKey)
                            Next
                        End If
                    End If
                Else
                    ' A non-stacking class keeps a single member: the lowest value if Worst is
                    ' set, otherwise the highest. Ties go to the first one met, because the
                    ' comparisons are strict.
                    BestBonus = Nothing
                    If CurClass.WorstValue <> 0 Then
                        BestValue = 99999999999.0
                        RuleText = "Use Worst 1"
                        For Each CurBonus In BonusList
                            If CurBonus.Classes.Contains(tmpClass) AndAlso CurBonus.Value < BestValue Then
                                BestValue = CurBonus.Value
                                BestBonus = CurBonus
                            End If
                        Next
                    Else
                        ' The best search starts at 0, so only a positive value can win. If every
                        ' member is zero or negative, BestBonus stays Nothing and all members are
                        ' kept.
                        BestValue = 0
                        RuleText = "Use Best 1"
                        For Each CurBonus In BonusList
                            If CurBonus.Classes.Contains(tmpClass) AndAlso CurBonus.Value > BestValue Then
                                BestValue = CurBonus.Value
                                BestBonus = CurBonus
                            End If
                        Next
                    End If
                    If BestBonus IsNot Nothing Then
                        RemoveList = New Collection
                        For Each CurBonus In BonusList
                            ' The kept bonus is recognised by its CollectionKey, not by reference.
                            ' Every other member of this class goes on the removal list.
                            If CurBonus.Classes.Contains(tmpClass) AndAlso CurBonus.CollectionKey <> BestBonus.CollectionKey Then
                                RemoveList.Add(CurBonus)
                            End If
                        Next
                        If RemoveList.Count > 0 Then
                            BonusListCollection.Add(FormatString("BonusClass '{0}' rules excluded some bonuses (No Stacking, {1}).", CurClass.Name, RuleText), "")
                            For Each CurBonus In RemoveList
                                BonusList.Remove(CurBonus.CollectionKey)
                            Next
                        End If
                    End If
                End If
            Next

            ' Runs after all trimming. The surviving members of each class are summed, and the
            ' class's limits produce a correction instead of changing any bonus. For example, a
            ' total of 7 with UpTo 4 gives −3, and a total of −1 with DownTo 2 gives +3. A bonus
            ' that belongs to two classes counts toward both totals.
            ClassAdjust = 0
            For Each tmpClass In ClassList
                CurClass = MyOwner.BonusClasses(tmpClass)
                If CurClass.UptoIsSet OrElse CurClass.DowntoIsSet Then
                    ClassTotal = 0
                    For Each CurBonus In BonusList
                        If CurBonus.Classes.Contains(tmpClass) Then
                            ClassTotal += CurBonus.Value
                        End If
                    Next
                    If CurClass.UptoIsSet AndAlso ClassTotal > CurClass.UptoValue Then
                        tmp = CurClass.UptoValue - ClassTotal
                        ClassAdjust += tmp
                        ' A negative number already carries its minus sign when converted to text,
                        ' so only positive corrections get a "+".
                        RuleText = "" & tmp
                        If tmp > 0 Then
                            RuleText = "+" & RuleText
                        End If
                        ClassMessages.Add(FormatString("{0} from BonusClass '{1}' rules (UpTo {2}).", RuleText, CurClass.Name, CurClass.UptoValue.ToString()))
                    End If
                    If CurClass.DowntoIsSet AndAlso ClassTotal < CurClass.DowntoValue Then
                        tmp = CurClass.DowntoValue - ClassTotal
                        ClassAdjust += tmp
                        RuleText = "" & tmp
                        If tmp > 0 Then
                            RuleText = "+" & RuleText
                        End If
                        ClassMessages.Add(FormatString("{0} from BonusClass '{1}' rules (DownTo {2}).", RuleText, CurClass.Name, CurClass.DowntoValue.ToString()))
                    End If
                End If
            Next
        End If

        ' Sums the surviving bonuses and writes their listing lines. Without ListAs, the line
        ' names the root owner item, or the FromName/FromExt pair for a gains bonus. A zero value
        ' is shown as "+0" because the test is >= 0.
        For Each CurBonus In BonusList
            TotalBonus += CurBonus.Value
            If CurBonus.ListAs = "" Then
                RootItem = RootOwnerItem(CurBonus.Owner)
                BonusText = "" & CurBonus.Value & " from '" & RootItem.DisplayName & "'"
                If CurBonus.IsGains Then
                    BonusText = "" & CurBonus.Value & " from '" & CombinedName(CurBonus.FromName, CurBonus.FromExt) & "'"
                End If
                If CurBonus.Value >= 0 Then
                    BonusText = "+" & BonusText
                End If
                BonusListCollection.Add(BonusText, "")
            Else
                BonusText = CurBonus.ListAs
                ' Custom ListAs text is passed through BonusListAsSpecialCaseSubs before it is
                ' listed.
                BonusText = BonusListAsSpecialCaseSubs(BonusText, CurBonus)
                BonusListCollection.Add(BonusText, "")
            End If
        Next

        ' For stats named block, dodge or parry (the name test ignores case), a positive
        ' DefenseBonus from the owner is added and listed. A zero or negative value is ignored.
        If ItemType = TraitTypes.Stats Then
            DB = Owner.DefenseBonus()
            If DB > 0 Then
                If Name.ToLower() = "block" Then
                    TotalBonus += DB
                    BonusText = "+" & DB & " from 'shield DB'"
                    BonusListCollection.Add(BonusText, "")
                End If
                If Name.ToLower() = "dodge" Then
                    TotalBonus += DB
                    BonusText = "+" & DB & " from 'shield DB'"
                    BonusListCollection.Add(BonusText, "")
                End If
                If Name.ToLower() = "parry" Then
                    TotalBonus += DB
                    BonusText = "+" & DB & " from 'shield DB'"
                    BonusListCollection.Add(BonusText, "")
                End If
            End If
        End If

        ' Class corrections are added last, and their messages are listed after every bonus line
        ' and the shield line.
        TotalBonus += ClassAdjust
        If ClassMessages.Count > 0 Then
            For Each tmpClass In ClassMessages
                BonusListCollection.Add(tmpClass, "")
            Next
        End If

        Return TotalBonus
    End Function

    ''' <summary>
    ''' Returns the total point-cost bonus using the level function's pipeline, but for bonuses that
    ''' affect "points" and for classes whose Affects is Points. It has no cutoff for unbought
    ''' skills and no defense-bonus step. Its listing lines carry a "pts" suffix.
    ''' </summary>
    Public Function CalcApplicableSysPoints() As Double
        Dim tmp As Double
        Dim ClassList As Collection
        Dim BonusList As New Collection
        ClassList = New Collection
        Dim BestBonus As Bonus
        Dim BestValue As Double, ClassAdjust As Double
        Dim ClassMessages As Collection
        Dim ClassTotal As Double
        Dim CurBonus As Bonus
        Dim CurClass As BonusClass
        Dim RootItem As GCATrait
        Dim RemoveList As Collection
        Dim tmpClass As String, RuleText As String, BonusText As String
        Dim TotalBonus As Double = 0
        Dim SortedBonuses As Collection, SortedValues As Collection
        Dim Inserted As Boolean
        Dim i As Integer, j As Integer, k As Integer

        ' Same qualifying test as the level function, except that "points" replaces "level".
        For Each CurBonus In AffectedByBonuses
            With CurBonus
                If .BonusType = 1 OrElse .BonusType = 3 Then
                    If .Affects = "points" AndAlso Not .IgnoreMe Then
                        If BonusExceptionApplies(CurBonus) Then
                            Continue For
                        End If
                        BonusList.Add(CurBonus, CurBonus.CollectionKey)
                        If CurBonus.Classes.Count > 0 Then
                            For Each tmpClass In CurBonus.Classes
                                If Not ClassList.Contains(tmpClass) Then
                                    ClassList.Add(tmpClass, tmpClass)
                                End If
                            Next
                        End If
                    End If
                End If
            End With
        Next

        RemoveList = New Collection
        BestBonus = Nothing
        RuleText = "Use Best 1"
        ClassAdjust = 0
        ClassMessages = New Collection
        If MyOwner.BonusClasses.Count > 0 Then
            RemoveList = New Collection
            ' Removes unknown class names and classes that do not affect Points, so every later
            ' lookup by name succeeds.
            For Each tmpClass In ClassList
                If MyOwner.BonusClasses.Contains(tmpClass) Then
                    CurClass = MyOwner.BonusClasses(tmpClass)
                    If CurClass.Affects <> BonusClassAffects.Points Then
                        RemoveList.Add(tmpClass)
                    End If
                Else
                    RemoveList.Add(tmpClass)
                End If
            Next
            If RemoveList.Count > 0 Then
                For Each tmpClass In RemoveList
                    ClassList.Remove(tmpClass)
                Next
            End If

            For Each tmpClass In ClassList
                CurClass = MyOwner.BonusClasses(tmpClass)
                ' The stacking branch sorts members in descending order and keeps the first Best N
                ' or the last Worst N. For example, 6, 4, 1 with Worst 2 removes the 6.
                If CurClass.Stacks Then
                    If CurClass.WorstValue <> 0 OrElse CurClass.BestValue <> 0 Then
                        SortedValues = New Collection
                        SortedBonuses = New Collection
                        For Each CurBonus In BonusList
                            If CurBonus.Classes.Contains(tmpClass) Then
                                If SortedBonuses.Count = 0 Then
                                    SortedValues.Add(CurBonus.Value)
                                    SortedBonuses.Add(CurBonus)
                                Else
                                    Inserted = False
                                    For i = 1 To SortedBonuses.Count
                                        ' The stored value is converted to Double explicitly
                                        ' before the comparison. Equal values still keep the order
                                        ' they were met in.
                                        If CurBonus.Value > CDbl(SortedValues(i)) Then
                                            Inserted = True
                                            SortedValues.Add(CurBonus.Value, Before:=i)
                                            SortedBonuses.Add(CurBonus, Before:=i)
                                            Exit For
                                        End If
                                    Next
                                    If Not Inserted Then
                                        SortedValues.Add(CurBonus.Value)
                                        SortedBonuses.Add(CurBonus)
                                    End If
                                End If
                            End If
                        Next
                        RemoveList = New Collection
                        If CurClass.WorstValue <> 0 Then
                            RuleText = "Use Worst " & CurClass.WorstValue
                            If CurClass.WorstValue < SortedBonuses.Count Then
                                For j = 1 To SortedBonuses.Count - CurClass.WorstValue
                                    RemoveList.Add(SortedBonuses(j))
                                Next
                            End If
                        Else
                            RuleText = "Use Best " & CurClass.BestValue
                            If CurClass.BestValue < SortedBonuses.Count Then
                                For k = CurClass.BestValue + 1 To SortedBonuses.Count
                                    RemoveList.Add(SortedBonuses(k))
                                Next
                            End If
                        End If
                        If RemoveList.Count > 0 Then
                            BonusListCollection.Add(FormatString("BonusClass '{0}' rules excluded some bonuses ({1}).", CurClass.Name, RuleText), "")
                            For Each CurBonus In RemoveList
                                BonusList.Remove(CurBonus.CollectionKey)
                            Next
                        End If
                    End If
                Else
                    ' A non-stacking class keeps one member. The best search starts at 0, so if no
                    ' member is positive, nothing is removed.
                    BestBonus = Nothing
                    If CurClass.WorstValue <> 0 Then
                        BestValue = 99999999999.0
                        RuleText = "Use Worst 1"
                        For Each CurBonus In BonusList
                            If CurBonus.Classes.Contains(tmpClass) AndAlso CurBonus.Value < BestValue Then
                                BestValue = CurBonus.Value
                                BestBonus = CurBonus
                            End If
                        Next
                    Else
                        BestValue = 0
                        RuleText = "Use Best 1"
                        For Each CurBonus In BonusList
                            If CurBonus.Classes.Contains(tmpClass) AndAlso CurBonus.Value > BestValue Then
                                BestValue = CurBonus.Value
                                BestBonus = CurBonus
                            End If
                        Next
                    End If
                    If BestBonus IsNot Nothing Then
                        RemoveList = New Collection
                        For Each CurBonus In BonusList
                            If CurBonus.Classes.Contains(tmpClass) AndAlso CurBonus.CollectionKey <> BestBonus.CollectionKey Then
                                RemoveList.Add(CurBonus)
                            End If
                        Next
                        If RemoveList.Count > 0 Then
                            BonusListCollection.Add(FormatString("BonusClass '{0}' rules excluded some bonuses (No Stacking, {1}).", CurClass.Name, RuleText), "")
                            For Each CurBonus In RemoveList
                                BonusList.Remove(CurBonus.CollectionKey)
                            Next
                        End If
                    End If
                End If
            Next

            ' An UpTo/DownTo correction, in points. For example, members totaling 10 with UpTo 6
            ' give −6pts.
            ClassAdjust = 0
            For Each tmpClass In ClassList
                CurClass = MyOwner.BonusClasses(tmpClass)
                If CurClass.UptoIsSet OrElse CurClass.DowntoIsSet Then
                    ClassTotal = 0
                    For Each CurBonus In BonusList
                        If CurBonus.Classes.Contains(tmpClass) Then
                            ClassTotal += CurBonus.Value
                        End If
                    Next
                    If CurClass.UptoIsSet AndAlso ClassTotal > CurClass.UptoValue Then
                        tmp = CurClass.UptoValue - ClassTotal
                        ClassAdjust += tmp
                        RuleText = "" & tmp
                        If tmp > 0 Then
                            RuleText = "+" & RuleText
                        End If
                        ClassMessages.Add(FormatString("{0}pts from BonusClass '{1}' rules (UpTo {2}).", RuleText, CurClass.Name, CurClass.UptoValue.ToString()))
                    End If
                    If CurClass.DowntoIsSet AndAlso ClassTotal < CurClass.DowntoValue Then
                        tmp = CurClass.DowntoValue - ClassTotal
                        ClassAdjust += tmp
                        RuleText = "" & tmp
                        If tmp > 0 Then
                            RuleText = "+" & RuleText
                        End If
                        ClassMessages.Add(FormatString("{0}pts from BonusClass '{1}' rules (DownTo {2}).", RuleText, CurClass.Name, CurClass.DowntoValue.ToString()))
                    End If
                End If
            Next
        End If

        ' Every surviving bonus is summed and listed. Lines without ListAs are built here, and
        ' lines with ListAs go through the special-case substitution.
        For Each CurBonus In BonusList
            TotalBonus += CurBonus.Value
            If CurBonus.ListAs = "" Then
                RootItem = RootOwnerItem(CurBonus.Owner)
                BonusText = "" & CurBonus.Value & "pts  from '" & RootItem.DisplayName & "'"
                If CurBonus.IsGains Then
                    BonusText = "" & CurBonus.Value & "pts  from '" & CombinedName(CurBonus.FromName, CurBonus.FromExt) & "'"
                End If
                If CurBonus.Value >= 0 Then
                    BonusText = "+" & BonusText
                End If
                BonusListCollection.Add(BonusText, "")
            Else
                BonusText = CurBonus.ListAs
                BonusText = BonusListAsSpecialCaseSubs(BonusText, CurBonus)
                BonusListCollection.Add(BonusText, "")
            End If
        Next

        ' Point corrections from the class rules are applied after the listed bonuses, and their
        ' messages come after them.
        TotalBonus += ClassAdjust
        If ClassMessages.Count > 0 Then
            For Each tmpClass In ClassMessages
                BonusListCollection.Add(tmpClass, "")
            Next
        End If

        Return TotalBonus
    End Function

    ''' <summary>
    ''' Converts the mode number into the mode object with Modes.Mode and delegates to that
    ''' overload.
    ''' </summary>
    Public Function CalcApplicableModeTargetTagBonus(CurMode As Integer, TheTargetTag As String) As Double
        Return CalcApplicableModeTargetTagBonus(Modes.Mode(CurMode), TheTargetTag)
    End Function

    ''' <summary>
    ''' Sums bonuses whose BonusType is 1 or 3, whose Affects is "other", and whose TargetTag equals
    ''' the requested tag in lower case. The requested tag is lower-cased, but the bonus's TargetTag
    ''' is compared as stored. Class rules are not applied here.
    ''' </summary>
    Public Function CalcApplicableTargetTagBonus(TheTargetTag As String) As Double
        Dim i As Integer
        Dim RootItem As GCATrait
        Dim BonusText As String
        Dim TotalBonus As Double
        Dim LowerTag As String = LCase(TheTargetTag)

        TotalBonus = 0
        ' The loop is indexed from 1 because AffectedByBonuses is read by 1-based position here.
        For i = 1 To AffectedByBonuses.Count()
            With AffectedByBonuses(i)
                If .BonusType = 1 OrElse .BonusType = 3 Then
                    If .Affects = "other" AndAlso .TargetTag = LowerTag AndAlso Not .IgnoreMe Then
                        If BonusExceptionApplies(AffectedByBonuses(i)) Then
                            Continue For
                        End If
                        ' The value counts toward the total even when IncludeBonusText hides its
                        ' listing line.
                        TotalBonus += .Value
                        RootItem = RootOwnerItem(.Owner)
                        ' The default line also names the target tag. For example, a value of 2
                        ' for tag "dr" from an item shown as "Armor" becomes "+2 dr from 'Armor'".
                        BonusText = "" & .Value & " " & .TargetTag & " from '" & RootItem.DisplayName & "'"
                        If .ListAs = "" Then
                            If .Value >= 0 Then
                                BonusText = "+" & BonusText
                            End If
                            ' Whether a line is listed depends only on IncludeBonusText for the
                            ' root owner item, whichever text form is used.
                            If IncludeBonusText(RootItem) Then
                                BonusListCollection.Add(BonusText, "")
                            End If
                        ElseIf IncludeBonusText(RootItem) Then
                            BonusText = .ListAs
                            BonusText = BonusListAsSpecialCaseSubs(BonusText, AffectedByBonuses(i))
                            BonusListCollection.Add(BonusText, "")
                        End If
                    End If
                End If
            End With
        Next

        Return TotalBonus
    End Function

    ''' <summary>
    ''' Converts the mode number through Modes.Mode and returns the text produced by the overload
    ''' that takes the mode object.
    ''' </summary>
    Public Function CalcApplicableModeTargetTagBonusString(CurMode As Integer, TheTargetTag As String) As String
        Return CalcApplicableModeTargetTagBonusString(Modes.Mode(CurMode), TheTargetTag)
    End Function

End Class
