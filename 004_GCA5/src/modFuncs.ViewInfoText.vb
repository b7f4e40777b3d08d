' Builds the rich-text (RTF fragment) shown in an information view for a trait, a library trait or
' a modifier. ReturnViewInfoText first looks for a UI template configured for the object's item
' type, using entry 0 for modifiers. If that template yields text, one of two processors expands
' it, and the result is normalized and returned with a closing rule. Otherwise the function
' assembles a fixed layout: a header, page references, fields chosen by item type, character-only
' details for GCATrait, and optional touch output when the engine config tracks book touches. An
' unknown object type produces a notification and an empty string.
Imports System.Text
Imports System.Reflection
Imports GCA5Engine
Imports GCA5Engine.modConstants
Imports GCA5Engine.modTools
Imports GCA5Engine.modHelperFunctions
Imports GCA5Engine.modUIAssistance
Imports GCA5Engine.modEval
Imports C1.Win.C1FlexGrid
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Partial Public Module modFuncs

  Public Function ReturnViewInfoText(ByVal QueryObject As Object) As String
    Dim baseFontSize As Single
    Dim sb As New StringBuilder(256)
    Dim xResultText As String
    Dim xTemplate As String

    ' The font size is read once for the fixed layout, and \fs takes half-points. For example, a
    ' base of 20 gives \fs20 for body text, \fs25 for a trait title (1.25 times) and \fs30 for a
    ' modifier title (1.5 times), each truncated by Int.
    baseFontSize = ViewInfoDefaultFontSize()
    Dim UITemplate As ViewInfoTemplate

    xTemplate = ""
    UITemplate = Nothing

    If TypeOf QueryObject Is GCATrait OrElse TypeOf QueryObject Is SystemTrait Then
      ' Trait templates are indexed by the object's ItemType, while modifiers always use entry 0.
      ' Any other type leaves both variables empty and falls through to the fixed layout branch
      ' below.
      UITemplate = UIConfig(QueryObject.ItemType)
      xTemplate = UIConfig(QueryObject.ItemType).RTFText
    ElseIf TypeOf QueryObject Is GCAModifier Then
      UITemplate = UIConfig(0)
      xTemplate = UIConfig(0).RTFText
    End If

    If UITemplate IsNot Nothing Then
      ' In debug mode the template is re-read from its file on every call, so edits to that file
      ' appear the next time an item is viewed.
      If UITemplate.DebugMode = True Then
        UITemplate.LoadFile(UITemplate.FileUsed, "")
        xTemplate = UITemplate.RTFText
      End If
    End If

    ' A non-empty template fully replaces the fixed layout and the function returns early, while
    ' an empty template, or no template at all, falls through. UITemplate is set whenever
    ' xTemplate is non-empty, because both are assigned together above.
    If xTemplate <> "" Then
      ' AlternateMode picks between the two template processors. Each one receives the object and
      ' the raw template text and returns the expanded text.
      If UITemplate.AlternateMode = True Then
        xTemplate = ProcessViewInfoTemplateALT(QueryObject, xTemplate)
      Else
        xTemplate = ProcessViewInfoTemplate(QueryObject, xTemplate)
      End If
      ' CRLF pairs must be converted before lone CRs, because in the reverse order each CRLF would
      ' become two LFs. ReplaceAll is called here for its effect on xTemplate, not for a return
      ' value.
      modTools.ReplaceAll(xTemplate, vbNewLine, vbLf)
      modTools.ReplaceAll(xTemplate, vbCr, vbLf)
      ' Escaped percent signs are unescaped only after processing, so a literal \% in the template
      ' passes through the processor and appears as %.
      modTools.ReplaceAll(xTemplate, "\%", "%")
      sb.Append(xTemplate)
      ' Touch output is added only when TrackBookTouches is on, for library items and for
      ' modifiers whose value tag is empty. The fixed layout below applies the same conditions.
      If TypeOf QueryObject Is SystemTrait AndAlso modConstants.EngineConfig.TrackBookTouches = True Then
        sb.Append("\par ")
        sb.Append("\par ")
        sb.Append("{\f1\b Touches: }" & QueryObject.TouchOutputRTF)
      End If
      If TypeOf QueryObject Is GCAModifier AndAlso QueryObject.TagItem("value") = "" AndAlso modConstants.EngineConfig.TrackBookTouches = True Then
        sb.Append("\par ")
        sb.Append("\par ")
        sb.Append("{\f1\b Touches: }" & QueryObject.TouchOutputRTF)
      End If
      sb.Append("\par ")
      ' The closing rule is an underlined run of spaces, and its size here is set explicitly from
      ' ViewInfoDefaultFontSize, unlike the rule at the end of the fixed layout.
      sb.Append("{\pard\fs" & CStr(Int(ViewInfoDefaultFontSize())) & "\ul                                                             }")
      sb.Append("\par ")
      sb.Append("\par ")
      Return sb.ToString
    End If

    If TypeOf QueryObject Is GCATrait OrElse TypeOf QueryObject Is SystemTrait Then
      'Header section: same for all trait-types.
      sb.Append("\par ")
      sb.Append("{\b\f0\fs" & CStr(Int(baseFontSize * 1.25)) & "\cf2 " & QueryObject.DisplayName & "}")
      If TypeOf QueryObject Is SystemTrait Then
        sb.Append("\par ")
        ' Only library items get the Library Item subtitle, which names the list for their item
        ' type.
        sb.Append("{\f1\fs" & CStr(Int(baseFontSize * 1.1)) & " Library Item (" & ReturnLongListName(QueryObject.ItemType) & ")}")
      End If
      sb.Append("\par ")
      ' Any non-empty inactive tag counts as inactive, and the value itself is not examined.
      If QueryObject.TagItem("inactive") <> "" Then
        sb.Append("\par ")
        sb.Append("{\f1\b\cf1 This trait is Inactive.}")
      End If

      ' Restores the base size after the enlarged title, so the text that follows returns to body
      ' size.
      sb.Append("\fs" & CStr(Int(baseFontSize)) & " ")

      'Page reference section: pages are broken out for processing purposes, and styled as links if a PDF is available.
      sb.Append("\par ")
      xResultText = QueryObject.TagItem("page")
      xResultText = modEval.CompactBas(xResultText)

      sb.Append("{\f1\b Page: }")
      If xResultText <> "" Then
        Dim xPage() As String
        Dim oPageRef As PageCodeRef
        Dim xPageRef As String
        Dim xHDCode As String
        Dim i As Integer
        ' The page tag is split on commas, so "B12, X5" gives "B12" and " X5", and each entry is
        ' trimmed. Empty entries are skipped. A ", " separator follows each entry whose index is
        ' not the last one in the split array.
        xPage = Split(xResultText, ",")
        For i = 0 To UBound(xPage)
          xPageRef = xPage(i).Trim
          If xPageRef <> "" Then
            oPageRef = New PageCodeRef
            oPageRef.SetBookAndPage(xPageRef)
            If oPageRef.Book.PDF <> "" Then
              xHDCode = ""
              If modConstants.EngineConfig.PDFUnderlineLinks = True Then
                xHDCode = xHDCode & "\ul"
              End If
              If modConstants.EngineConfig.PDFBoldLinks = True Then
                xHDCode = xHDCode & "\b"
              End If
              sb.Append("{\cf6" & xHDCode & " " & xPageRef & "}")
              If i <> UBound(xPage) Then
                sb.Append(", ")
              End If
            Else
              sb.Append(xPageRef)
              If i <> UBound(xPage) Then
                sb.Append(", ")
              End If
            End If
          End If
        Next i
      End If

      'Build individual fields.
      sb.Append("\par ")

      ' Item type 1 adds no fields here, types 2 through 8 share one layout, and types 9, 10, 11
      ' and 12 each have their own. Any other ItemType adds nothing between the page line and the
      ' later sections.
      Select Case QueryObject.ItemType
        Case 1
        Case 4, 5, 6, 7, 3, 2, 8
          sb.Append("\par ")
          sb.Append("{\f1\b Cat.: }" & QueryObject.TagItem("cat"))

          sb.Append("\par ")
          ' Val of an empty upto tag is 0, so ReturnCostProgDisplay receives 0 when no upto limit
          ' is set.
          sb.Append("{\f1\b Cost: }" & ReturnCostProgDisplay(QueryObject.TagItem("cost"), Val(QueryObject.TagItem("upto"))))
          If QueryObject.TagItem("upto") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Upto: }" & QueryObject.TagItem("upto"))
          End If
          If QueryObject.TagItem("mods") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Modifiers: }" & QueryObject.TagItem("mods"))
          End If
          If QueryObject.TagItem("gives") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Gives: }" & QueryObject.TagItem("gives"))
          End If
          If QueryObject.TagItem("needs") <> "" Then
            xResultText = QueryObject.TagItem("needs")
            ' Alternatives in needs are separated by a bar, and each bar becomes a colored "or",
            ' so "A|B" renders as A{\cf2 or}B.
            modTools.ReplaceAll(xResultText, "|", "{\cf2 or}")
            sb.Append("\par ")
            sb.Append("{\f1\b Needs: }" & xResultText)
          End If
          If QueryObject.TagItem("taboo") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Taboo: }" & QueryObject.TagItem("taboo"))
          End If
          If QueryObject.TagItem("description") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Desc.: }" & QueryObject.TagItem("description"))
          End If
          If QueryObject.TagItem("notes") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Notes: }" & QueryObject.TagItem("notes"))
          End If

        Case 9
          sb.Append("\par ")
          sb.Append("{\f1\b Type: }" & QueryObject.TagItem("type"))
          sb.Append("\par ")
          sb.Append("{\f1\b Cat.: }" & QueryObject.TagItem("cat"))
          If QueryObject.TagItem("upto") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Upto: }" & QueryObject.TagItem("upto"))
          End If
          If QueryObject.TagItem("needs") <> "" Then
            xResultText = QueryObject.TagItem("needs")
            modTools.ReplaceAll(xResultText, "|", "{\cf2 or}")
            sb.Append("\par ")
            sb.Append("{\f1\b Needs: }" & xResultText)
          End If
          If QueryObject.TagItem("taboo") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Taboo: }" & QueryObject.TagItem("taboo"))
          End If
          If QueryObject.TagItem("default") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Default: }" & QueryObject.TagItem("default"))
          End If

          If QueryObject.TagItem("gives") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Gives: }" & QueryObject.TagItem("gives"))
          End If
          If QueryObject.TagItem("description") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Desc.: }" & QueryObject.TagItem("description"))
            ' Resets the font size to the base after the description text, as is done after the
            ' title.
            sb.Append("\fs" & CStr(Int(baseFontSize)) & " ")
          End If
          If QueryObject.TagItem("notes") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Notes: }" & QueryObject.TagItem("notes"))
          End If

        Case 10
          sb.Append("\par ")
          sb.Append("{\f1\b Type: }" & QueryObject.TagItem("type"))
          sb.Append("\par ")
          ' For this item type the cat tag is labelled College instead of Cat.
          sb.Append("{\f1\b College: }" & QueryObject.TagItem("cat"))
          If QueryObject.TagItem("upto") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Upto: }" & QueryObject.TagItem("upto"))
          End If
          If QueryObject.TagItem("needs") <> "" Then
            xResultText = QueryObject.TagItem("needs")
            modTools.ReplaceAll(xResultText, "|", "{\cf2 or}")
            sb.Append("\par ")
            sb.Append("{\f1\b Needs: }" & xResultText)
          End If
          If QueryObject.TagItem("taboo") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Taboo: }" & QueryObject.TagItem("taboo"))
          End If
          If QueryObject.TagItem("prereqcount") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Prereq Count: }" & QueryObject.TagItem("prereqcount"))
          End If
          If QueryObject.TagItem("castingcost") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Casting Cost: }" & QueryObject.TagItem("castingcost"))
          End If
          If QueryObject.TagItem("time") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Casting Time: }" & QueryObject.TagItem("time"))
          End If
          If QueryObject.TagItem("duration") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Duration: }" & QueryObject.TagItem("duration"))
          End If
          If QueryObject.TagItem("description") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Desc.: }" & QueryObject.TagItem("description"))
            sb.Append("\fs" & CStr(Int(baseFontSize)) & " ")
          End If
          If QueryObject.TagItem("notes") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Notes: }" & QueryObject.TagItem("notes"))
          End If

        Case 11
          sb.Append("\par ")
          sb.Append("{\f1\b Cat.: }" & QueryObject.TagItem("cat"))
          sb.Append("\par ")
          sb.Append("\par ")
          ' This layout writes the basecost and baseweight lines even when those tags are empty,
          ' unlike the optional fields that follow them.
          sb.Append("{\f1\b Cost: }" & QueryObject.TagItem("basecost"))
          sb.Append("\par ")
          sb.Append("{\f1\b Weight: }" & QueryObject.TagItem("baseweight"))
          If QueryObject.TagItem("description") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Desc.: }" & QueryObject.TagItem("description"))
          End If
          If QueryObject.TagItem("notes") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Notes: }" & QueryObject.TagItem("notes"))
          End If

        Case 12
          sb.Append("\par ")
          sb.Append("{\f1\b Cat.: }" & QueryObject.TagItem("cat"))

          sb.Append("\par ")
          sb.Append("\par ")
          ' An empty cost tag is shown as 0 instead of being left blank, while displaycost is
          ' shown as it stands.
          If QueryObject.TagItem("cost") <> "" Then
            sb.Append("{\f1\b Base Cost: }" & QueryObject.TagItem("cost"))
          Else
            sb.Append("{\f1\b Base Cost: }0")
          End If
          sb.Append("\par ")
          sb.Append("{\f1\b Final Cost: }" & QueryObject.TagItem("displaycost"))
          If QueryObject.TagItem("sets") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Sets: }" & QueryObject.TagItem("sets"))
          End If
          If QueryObject.TagItem("gives") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Gives: }" & QueryObject.TagItem("gives"))
          End If
          If QueryObject.TagItem("adds") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Adds: }" & QueryObject.TagItem("adds"))
          End If
          If QueryObject.TagItem("creates") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Creates: }" & QueryObject.TagItem("creates"))
          End If
          If QueryObject.TagItem("mergetags") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b MergeTags: }" & QueryObject.TagItem("mergetags"))
          End If
          If QueryObject.TagItem("replacetags") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b ReplaceTags: }" & QueryObject.TagItem("replacetags"))
          End If
          If QueryObject.TagItem("needs") <> "" Then
            xResultText = QueryObject.TagItem("needs")
            modTools.ReplaceAll(xResultText, "|", "{\cf2 or}")
            sb.Append("\par ")
            sb.Append("{\f1\b Needs: }" & xResultText)
          End If
          If QueryObject.TagItem("taboo") <> "" Then
            sb.Append("\par ")
            sb.Append("\par ")
            sb.Append("{\f1\b Taboo: }" & QueryObject.TagItem("taboo"))
          End If
          If QueryObject.TagItem("features") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Features: }" & QueryObject.TagItem("features"))
          End If
          If QueryObject.TagItem("description") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Desc.: }" & QueryObject.TagItem("description"))
          End If
          If QueryObject.TagItem("notes") <> "" Then
            sb.Append("\par ")
            sb.Append("{\f1\b Notes: }" & QueryObject.TagItem("notes"))
          End If
      End Select

      ' Only GCATrait objects reach this section. It reports state taken from the object and its
      ' owner, such as locks, component links, applied modifiers, taboos, bonuses and
      ' conditionals.
      If TypeOf QueryObject Is GCATrait Then
        'Character Info section: flags characteristics not normally accessible (but potentially caused by modifier).

        sb.Append("\par ")
        sb.Append("\par ")
        sb.Append("{\b\f1\cf2 Character Info}")
        sb.Append("\fs" & CStr(Int(baseFontSize)) & " ")

        xResultText = QueryObject.TagItem("locked")
        ' The locked and gms tags are treated as flags in the same way as inactive: any non-empty
        ' value writes the line.
        If xResultText <> "" Then
          sb.Append("\par ")
          sb.Append("{\f1\cf1 Trait is locked, and can't be edited.}")
        End If

        xResultText = QueryObject.TagItem("gms")
        If xResultText <> "" Then
          sb.Append("\par ")
          sb.Append("{\f1 Include on GM Sheet.}")
        End If

        xResultText = QueryObject.TagItem("keep")
        If xResultText <> "" Then
          Dim oComp As Object
          Dim xKeep As String
          ' The lookup key is "k" followed by the keep tag, so a keep of 12 looks up k12 in the
          ' owner's item collection. If the lookup yields Nothing, no Component Of line is
          ' written.
          xKeep = "k" & xResultText
          oComp = QueryObject.owner.items.item(xKeep)
          Dim oTrait As GCATrait
          oTrait = DirectCast(oComp, GCATrait)
          If oTrait IsNot Nothing Then
            sb.Append("\par ")
            sb.Append("{\f1\b Component Of: } " & oTrait.DisplayName)
          End If
        End If

        xResultText = QueryObject.TagItem("deffrom")
        If xResultText <> "" Then
          sb.Append("\par ")
          sb.Append("{\f1\b Defaulted From: }" & xResultText)
        End If

        ' Mods is indexed from 1. Each entry is written as its expanded full name, a comma and its
        ' value tag; entries are joined by "; " and the last one ends with ".", so two modifiers
        ' give "A, +10%; B, -5%.".
        If QueryObject.Mods.Count > 0 Then
          sb.Append("\par ")
          sb.Append("{\f1\b Modifiers Applied: }")
          Dim i
          For i = 1 To QueryObject.Mods.Count
            sb.Append(QueryObject.Mods.Item(i).FullNameExpanded(True) & ", " & QueryObject.Mods.Item(i).TagItem("value"))
            If i = QueryObject.Mods.Count Then
              sb.Append(".")
            Else
              sb.Append("; ")
            End If
          Next i
        End If

        xResultText = QueryObject.TagItem("tabootext")
        If xResultText <> "" Then
          sb.Append("\par ")
          sb.Append("{\f1\cf1 Current Taboos: }")
          ' Current taboos use color 1, the same color as the inactive and locked warnings.
          sb.Append("{\cf1 " & xResultText & "}")
        End If

        ' The bonuslist and conditionallist tags are appended exactly as stored, with no
        ' reformatting.
        xResultText = QueryObject.TagItem("bonuslist")
        If xResultText <> "" Then
          sb.Append("\par ")
          sb.Append("{\f1\b Bonuses: }")
          sb.Append(xResultText)
        End If

        xResultText = QueryObject.TagItem("conditionallist")
        If xResultText <> "" Then
          sb.Append("\par ")
          sb.Append("{\f1\b Conditionals: }")
          sb.Append(xResultText)
        End If

        sb.Append("\par ")
        ' The User Notes line is always written for a GCATrait, even when the tag is empty.
        sb.Append("{\f1\b User Notes: }" & QueryObject.TagItem("usernotes"))
      End If

      If TypeOf QueryObject Is SystemTrait AndAlso modConstants.EngineConfig.TrackBookTouches = True Then
        sb.Append("\par ")
        sb.Append("\par ")
        sb.Append("{\f1\b Touches: }" & QueryObject.TouchOutputRTF)
      End If
      sb.Append("\par ")
      ' This closing rule carries no explicit font size, unlike the rule in the template branch.
      sb.Append("{\ul                                                             }")
      sb.Append("\par ")

    ElseIf TypeOf QueryObject Is GCAModifier Then
      sb.Append("\par ")
      ' The modifier title uses font 1 at 1.5 times the base size, whereas trait titles use font 0
      ' at 1.25 times.
      sb.Append("{\b\f1\fs" & CStr(Int(baseFontSize * 1.5)) & "\cf2 " & QueryObject.DisplayName & "}")
      sb.Append("\par ")

      sb.Append("\fs" & CStr(Int(baseFontSize)) & " ")
      sb.Append("{\f1\b Caption: }" & QueryObject.Caption)
      ' An empty value tag selects the Cost line and, later, the touches output. A non-empty value
      ' selects the Value line and, later, the applied modifiers and user notes.
      If QueryObject.TagItem("value") = "" Then
        sb.Append("\par ")
        sb.Append("{\f1\b Cost: }" & QueryObject.TagItem("cost"))
      Else
        sb.Append("\par ")
        sb.Append("{\f1\b Value: }" & QueryObject.TagItem("value"))
      End If

      sb.Append("\par ")
      sb.Append("\par ")
      sb.Append("{\f1\b Group: }" & QueryObject.TagItem("Group"))

      If QueryObject.TagItem("gives") <> "" Then
        sb.Append("\par ")
        sb.Append("{\f1\b Gives: }" & QueryObject.TagItem("gives"))
      End If

      If QueryObject.TagItem("description") <> "" Then
        sb.Append("\par ")
        sb.Append("{\f1\b Desc.: }" & QueryObject.TagItem("description"))
        sb.Append("\fs" & CStr(Int(baseFontSize)) & " ")
      End If
      If QueryObject.TagItem("notes") <> "" Then
        sb.Append("\par ")
        sb.Append("{\f1\b Notes: }" & QueryObject.TagItem("notes"))
      End If
      sb.Append("\par ")

      ' A modifier's page tag is written unchanged, without the splitting and link styling applied
      ' to trait pages.
      sb.Append("{\f1\b Page: }" & QueryObject.TagItem("page"))
      If QueryObject.TagItem("value") = "" Then
        If modConstants.EngineConfig.TrackBookTouches = True Then
          sb.Append("\par ")
          sb.Append("\par ")
          sb.Append("{\f1\b Touches: }" & QueryObject.TouchOutputRTF)
        End If
      Else
        ' Lists the modifier's own Mods in the same format used for traits.
        If QueryObject.Mods.Count > 0 Then
          sb.Append("\par ")
          sb.Append("{\f1\b Modifiers Applied: }")
          Dim i
          For i = 1 To QueryObject.Mods.Count
            sb.Append(QueryObject.Mods.Item(i).FullNameExpanded(True) & ", " & QueryObject.Mods.Item(i).TagItem("value"))
            If i = QueryObject.Mods.Count Then
              sb.Append(".")
            Else
              sb.Append("; ")
            End If
          Next i
        End If
        sb.Append("\par ")
        sb.Append("{\f1\b User Notes: }" & QueryObject.TagItem("usernotes"))
      End If
      sb.Append("\par ")
      sb.Append("{\ul                                                             }")
      sb.Append("\par ")

    Else
      ' For an unknown type the builder is still empty at this point, so after the notification
      ' the function returns an empty string.
      modUIAssistance.Notify("ReturnViewInfoText: Unknown object type.", Priority.Normal)
    End If

    Return sb.ToString
  End Function

End Module
