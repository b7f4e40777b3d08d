' Applies settings lines and command lines from data files to the library. For a settings line,
' ReturnSettingAndValue splits it at the first equals sign, then HandleSettingChange matches the
' setting name and writes the value into Settings, usually recording which file set it.
' DirectivePrecheck tells a caller whether a line starts with one of a fixed list of directive
' prefixes. DoCommand splits a command line at its first space and sends the argument and the full
' line to the matching DoCommand handler. It reports unknown or failed commands only when verbose
' mode is on.
Partial Public Class GCALibrary

#Region "settings line reader"

	''' <summary>
	''' Names are matched without regard to case, and a name that is not listed is silently ignored.
	''' Numeric settings go through Val, flag settings through a yes/true test, and tag settings are
	''' stored as the raw string.
	''' </summary>
	Public Sub HandleSettingChange(LoadLine As String, Optional CurrentFileBeingProcessed As String = "")
		Dim TheSetting As String = ""
		Dim TheValue As String = ""

		ReturnSettingAndValue(LoadLine, TheSetting, TheValue)
		' Both sides are lowercased, so "basepoints", "BASEPOINTS" and "BasePoints" all select the
		' same case.
		Select Case LCase(TheSetting)
			Case "CampaignName".ToLower
				Settings.CampaignName = TheValue
				' The _SetByFile field records the file that last set the value. It is an empty
				' string when the caller omits CurrentFileBeingProcessed.
				Settings.CampaignName_SetByFile = CurrentFileBeingProcessed
			Case "DefaultTL".ToLower
				Settings.DefaultTL = TheValue
				Settings.DefaultTL_SetByFile = CurrentFileBeingProcessed
			Case "BasePoints".ToLower
				' Val reads only the leading numeric part. "150 points" gives 150, while "abc" or
				' an empty value gives 0, so a bad value quietly becomes zero rather than failing.
				Settings.BasePoints = Val(TheValue)
				Settings.BasePoints_SetByFile = CurrentFileBeingProcessed
			Case "DisadLimit".ToLower
				Settings.DisadLimit = Val(TheValue)
				Settings.DisadLimit_SetByFile = CurrentFileBeingProcessed
			Case "QuirkLimit".ToLower
				Settings.QuirkLimit = Val(TheValue)
				Settings.QuirkLimit_SetByFile = CurrentFileBeingProcessed

			Case "HasDisadLimit".ToLower
				Select Case TheValue.ToLower
					' Only these four spellings, in any case, turn the flag on; "-1" matches VB's
					' numeric True. Any other text, including "on" or an empty value, sets the
					' flag to False rather than leaving it unchanged.
					Case "yes", "true", "1", "-1"
						Settings.HasDisadLimit = True
					Case Else
						Settings.HasDisadLimit = False
				End Select
				Settings.HasDisadLimit_SetByFile = CurrentFileBeingProcessed
			Case "HasQuirkLimit".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.HasQuirkLimit = True
					Case Else
						Settings.HasQuirkLimit = False
				End Select
				Settings.HasQuirkLimit_SetByFile = CurrentFileBeingProcessed

			Case "RuleOf".ToLower
				Settings.RuleOf = Val(TheValue)
				Settings.RuleOf_SetByFile = CurrentFileBeingProcessed
			Case "GlobalRuleOf".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.GlobalRuleOf = True
					Case Else
						Settings.GlobalRuleOf = False
				End Select
				Settings.GlobalRuleOf_SetByFile = CurrentFileBeingProcessed
			Case "UseDiceAddsConversion".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.UseDiceAddsConversion = True
					Case Else
						Settings.UseDiceAddsConversion = False
				End Select
				Settings.UseDiceAddsConversion_SetByFile = CurrentFileBeingProcessed
			Case "ModMultPercents".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.ModMultPercents = True
					Case Else
						Settings.ModMultPercents = False
				End Select
				Settings.ModMultPercents_SetByFile = CurrentFileBeingProcessed
			Case "AllowNonIQOptSpecs".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.AllowNonIQOptSpecs = True
					Case Else
						Settings.AllowNonIQOptSpecs = False
				End Select
				Settings.AllowNonIQOptSpecs_SetByFile = CurrentFileBeingProcessed

			Case "ModMaxNegPercentLimit".ToLower
				Settings.ModMaxNegPercentLimit = Val(TheValue)
				Settings.ModMaxNegPercentLimit_SetByFile = CurrentFileBeingProcessed
			Case "NoDefaultLevelDiscount".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.NoDefaultLevelDiscount = True
					Case Else
						Settings.NoDefaultLevelDiscount = False
				End Select
				Settings.NoDefaultLevelDiscount_SetByFile = CurrentFileBeingProcessed
			Case "AllowStackingFortify".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.AllowStackingFortify = True
					Case Else
						Settings.AllowStackingFortify = False
				End Select
				Settings.AllowStackingFortify_SetByFile = CurrentFileBeingProcessed
			Case "AllowStackingDeflect".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.AllowStackingDeflect = True
					Case Else
						Settings.AllowStackingDeflect = False
				End Select
				Settings.AllowStackingDeflect_SetByFile = CurrentFileBeingProcessed
			Case "AllowHalfPointSpells".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.AllowHalfPointSpells = True
					Case Else
						Settings.AllowHalfPointSpells = False
				End Select
				Settings.AllowHalfPointSpells_SetByFile = CurrentFileBeingProcessed

			Case "ShowBreak".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.ShowBreak = True
					Case Else
						Settings.ShowBreak = False
				End Select
				Settings.ShowBreak_SetByFile = CurrentFileBeingProcessed
			Case "ShowMalf".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.ShowMalf = True
					Case Else
						Settings.ShowMalf = False
				End Select
				Settings.ShowMalf_SetByFile = CurrentFileBeingProcessed
			Case "ShowLC".ToLower
				Select Case TheValue.ToLower
					Case "yes", "true", "1", "-1"
						Settings.ShowLC = True
					Case Else
						Settings.ShowLC = False
				End Select
				Settings.ShowLC_SetByFile = CurrentFileBeingProcessed

			' Each NeedsDefault setting accepts two or three alias spellings that write the same
			' field. Unlike the settings above, these record no _SetByFile source.
			Case "needsdefaultlevelstats", "needsdefaultstatvalue"
				Settings.NeedsDefaultLevelStats = Val(TheValue)
			Case "needsdefaultlevelads", "needsdefaultadvalue"
				Settings.NeedsDefaultLevelAds = Val(TheValue)
			Case "needsdefaultlevelskills", "needsdefaultskillvalue"
				Settings.NeedsDefaultLevelSkills = Val(TheValue)
			Case "needsdefaultlevelspells", "needsdefaultspellvalue"
				Settings.NeedsDefaultLevelSpells = Val(TheValue)
			Case "needsdefaultlevelequipment", "needsdefaultequipmentvalue"
				Settings.NeedsDefaultLevelEquipment = Val(TheValue)
			Case "needsdefaultlevelmaneuvers", "needsdefaultmaneuvervalue", "needsdefaulttechniquevalue"
				Settings.NeedsDefaultLevelManeuvers = Val(TheValue)

			' The value and tag variants keep TheValue as text; they do not convert it with Val
			' like the level variants.
			Case "needsdefaultvaluestats", "needsdefaultstattag"
				Settings.NeedsDefaultValueStats = TheValue
			Case "needsdefaultvalueads", "needsdefaultadtag"
				Settings.NeedsDefaultValueAds = TheValue
			Case "needsdefaultvalueskills", "needsdefaultskilltag"
				Settings.NeedsDefaultValueSkills = TheValue
			Case "needsdefaultvaluespells", "needsdefaultspelltag"
				Settings.NeedsDefaultValueSpells = TheValue
			Case "needsdefaultvalueequipment", "needsdefaultequipmenttag"
				Settings.NeedsDefaultValueEquipment = TheValue
			Case "needsdefaultvaluemaneuvers", "needsdefaultmaneuvertag", "needsdefaulttechniquetag"
				Settings.NeedsDefaultValueManeuvers = TheValue

		End Select
	End Sub

	''' <summary>
	''' Splits a line at the first equals sign into the setting and its value, both trimmed.
	''' </summary>
	Public Sub ReturnSettingAndValue(LineToBreak As String, ByRef Setting As String, ByRef Value As String)
		' InStr is 1-based and returns 0 when there is no "=". In "BasePoints = 150" the "=" is at
		' position 12. Left(…, 11) trims to "BasePoints", and Mid from 13 trims to "150".
		Dim EqualsPos As Integer
		EqualsPos = InStr(1, LineToBreak, "=")

		If EqualsPos <> 0 Then
			Setting = Trim(Left(LineToBreak, EqualsPos - 1))
			' Only the first "=" splits the line, so "a=b=c" gives setting "a" and value "b=c".
			Value = Trim(Mid(LineToBreak, EqualsPos + 1))
		Else
			' A line without "=" becomes a bare setting with an empty value. HandleSettingChange
			' then sets a flag to False, or a numeric setting to 0.
			Setting = Trim(LineToBreak)
			Value = ""
		End If
	End Sub

#End Region

#Region "Check for directive, reroute to DoCommand"
	''' <summary>
	''' Return true or false whether or not this object can process the command.
	''' </summary>
	Public Function DirectivePrecheck(LoadLine As String) As Boolean
		' A lowercased local copy is tested, so the match ignores case and the caller's string is
		' not changed. A leading space defeats every prefix test.
		LoadLine = LoadLine.ToLower
		' For these prefixes the "(" must follow the name at once; "#choice (" returns False.
		If LoadLine.StartsWith("#buildcharitemlist(") Then Return True
		If LoadLine.StartsWith("#buildlibraryitemlist(") Then Return True
		If LoadLine.StartsWith("#buildlist(") Then Return True
		If LoadLine.StartsWith("#choice(") Then Return True
		If LoadLine.StartsWith("#choicelist(") Then Return True
		If LoadLine.StartsWith("#concatlist(") Then Return True
		If LoadLine.StartsWith("#get(") Then Return True
		If LoadLine.StartsWith("#grouplist(") Then Return True
		If LoadLine.StartsWith("#input(") Then Return True
		If LoadLine.StartsWith("#inputreplace(") Then Return True
		If LoadLine.StartsWith("#inputtotag(") Then Return True
		If LoadLine.StartsWith("#inputtotagreplace(") Then Return True
		If LoadLine.StartsWith("#list(") Then Return True
		If LoadLine.StartsWith("#message(") Then Return True
		If LoadLine.StartsWith("#buildselectlist(") Then Return True
		If LoadLine.StartsWith("#buildselectlist(") Then Return True
		If LoadLine.StartsWith("#codes(") Then Return True
		If LoadLine.StartsWith("#loadout(") Then Return True
		If LoadLine.StartsWith("#newitem(") Then Return True
		If LoadLine.StartsWith("#newmod(") Then Return True
		' These prefixes have no parenthesis, so any line starting with the letters matches. For
		' example, "#reference" passes the "#ref" test and "#editor" passes "#edit".
		If LoadLine.StartsWith("#buildcombo") Then Return True
		If LoadLine.StartsWith("#buildit") Then Return True
		If LoadLine.StartsWith("#deleteme") Then Return True
		If LoadLine.StartsWith("#donotown") Then Return True
		If LoadLine.StartsWith("#edit") Then Return True
		If LoadLine.StartsWith("#noneeds") Then Return True
		If LoadLine.StartsWith("#ref") Then Return True
		Return False
	End Function


	''' <summary>
	''' Splits the line at the first space character and extracts what is the 'command' and what is the 'argument'. Drops command to lower case
	''' </summary>
	Public Sub DoCommand(LoadLine As String, Optional CurrentFileBeingProcessed As String = "")
		Dim Command As String
		Dim Argument As String
		Dim FirstSpace As Integer
		' Without a space, the If block below is skipped entirely. A bare "#verbose" with no
		' argument does nothing and gives no message, even in verbose mode.
		FirstSpace = InStr(1, LoadLine, " ")

		If FirstSpace > 0 Then
			' Left(LoadLine, FirstSpace) includes the space, which Trim removes, and lowercasing
			' makes "#Clone" match "#clone". For "#Clone Foo, Bar", FirstSpace is 7, Command is
			' "#clone" and Argument is "Foo, Bar". If the line begins with a space, Command is
			' empty and nothing matches.
			Command = LCase(Trim(Left(LoadLine, FirstSpace)))
			' Mid starts at the space itself, and Trim removes it along with any extra spacing
			' before the argument.
			Argument = Trim(Mid(LoadLine, FirstSpace))
			' Stays False both for a command not listed below and for a handler that returns
			' False. Both cases lead to the same verbose report.
			Dim FoundCommand As Boolean = False

			Select Case Command
				Case "#clone"
					' Each handler gets the argument and the full original line. Only some
					' handlers also get the current file name.
					FoundCommand = DoCommandClone(Argument, LoadLine, CurrentFileBeingProcessed)
				Case "#clonemod"
					FoundCommand = DoCommandCloneMod(Argument, LoadLine, CurrentFileBeingProcessed)
				Case "#delete"
					' The delete-style and list handlers take no file name parameter.
					FoundCommand = DoCommandDelete(Argument, LoadLine)
				Case "#replacetags"
					FoundCommand = DoCommandReplaceTags(Argument, LoadLine, CurrentFileBeingProcessed)
				Case "#replacemodtags"
					FoundCommand = DoCommandReplaceModTags(Argument, LoadLine, CurrentFileBeingProcessed)
				Case "#mergetags"
					FoundCommand = DoCommandMergeTags(Argument, LoadLine, CurrentFileBeingProcessed)
				Case "#mergemodtags"
					FoundCommand = DoCommandMergeModTags(Argument, LoadLine, CurrentFileBeingProcessed)

				Case "#deletebytag"
					FoundCommand = DoCommandDeleteByTag(Argument, LoadLine)
				Case "#deletecat"
					FoundCommand = DoCommandDeleteCat(Argument, LoadLine)
				Case "#deleteallcats"
					FoundCommand = DoCommandDeleteAllCats(Argument, LoadLine)

				Case "#deletefromgroup"
					FoundCommand = DoCommandDeleteFromGroup(Argument, LoadLine)
				Case "#deletemodsfromgroup"
					FoundCommand = DoCommandDeleteModsFromGroup(Argument, LoadLine)
				Case "#deletemodgroup"
					FoundCommand = DoCommandDeleteModGroup(Argument, LoadLine)

				Case "#store"
					' These four handlers receive an empty string in place of
					' CurrentFileBeingProcessed, whatever the caller passed.
					FoundCommand = DoCommandStore(Argument, LoadLine, "")
				Case "#verbose"
					FoundCommand = DoCommandVerbose(Argument, LoadLine, "")
				Case "#modifiergroupwarnings"
					FoundCommand = DoCommandModifierGroupWarnings(Argument, LoadLine, "")
				Case "#log"
					FoundCommand = DoCommandLog(Argument, LoadLine, "")

				Case "#deletefromlist"
					FoundCommand = DoCommandDeleteFromList(Argument, LoadLine)
				Case "#addtolist"
					FoundCommand = DoCommandAddToList(Argument, LoadLine)
				Case "#addtolistbytag"
					FoundCommand = DoCommandAddToListByTag(Argument, LoadLine)

			End Select

			If FoundCommand = False Then
				' Outside verbose mode an unrecognized or failed command is dropped silently.
				If EngineConfig.CurrentlyVerbose = True Then
					Dim TempMsg As String
					TempMsg = My.Resources.library_Command_UnknownCommand
					' The resource template is filled with the whole original line, not just the
					' command word, so the report shows the line as written.
					TempMsg = FormatString(TempMsg, LoadLine)
					Notify(TempMsg, Priority.Red)
					' The line number comes from EngineConfig.ReadingLineNumber, so it is only
					' meaningful if the caller keeps that value current while reading.
					Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
				End If
			End If
		End If
	End Sub
#End Region


End Class
