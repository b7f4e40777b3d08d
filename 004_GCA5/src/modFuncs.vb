' Expands the info-display templates used for the rich text view and holds a few shared UI hooks.
' UIConfig is a shared configuration instance, and the plugin entry points pass straight through
' to frmMain's actions on the current selection. A template runs through a fixed series of passes.
' First, library-only and character-only blocks are kept or removed, depending on whether the
' queried object comes from a library. Next come size adjustments, then empty and not-empty
' conditional blocks, and last the tag variables. Each pass has a bracket form (`[cmd ...]`) and
' an ALT form with a separate closing tag, and each has its own entry point.
Imports GCA5Engine

Partial Public Module modFuncs

#Region "UIConfig"

    ''' <summary>
    ''' Module-wide configuration object; ViewInfoDefaultFontSize reads its
    ''' PreferredRTFMinimumFontSize, and WithEvents lets Handles clauses elsewhere receive its
    ''' events.
    ''' </summary>
    Public WithEvents UIConfig As New ConfigUI

#End Region
#Region "Plugin Functions"

    ''' <summary>
    ''' Each Plugin_ routine forwards to the matching CurrentlySelected_ action on frmMain, so
    ''' plugins act on whatever the main form currently has selected.
    ''' </summary>
    Public Sub Plugin_IncrementTraits()
        frmMain.CurrentlySelected_IncrementTraits()
    End Sub
    Public Sub Plugin_DecrementTraits()
        frmMain.CurrentlySelected_DecrementTraits()
    End Sub
    Public Sub Plugin_EditTraits()
        frmMain.CurrentlySelected_EditTraits()
    End Sub
    Public Sub Plugin_DeleteTraits()
        frmMain.CurrentlySelected_DeleteTraits()
    End Sub
    Public Sub Plugin_CopyTraits()
        frmMain.CurrentlySelected_CopyTraits()
    End Sub
    Public Sub Plugin_CopyMods()
        frmMain.CurrentlySelected_CopyMods()
    End Sub

#End Region
#Region "Rich Text Display Parsing Functions"

    ''' <summary>
    ''' Handles the `[char ...]` bracket form. For a character object the text inside the brackets
    ''' is kept and only the tag is removed; for a library or system object the whole block is
    ''' removed.
    ''' </summary>
    Public Function ProcessViewInfoTemplateCharCommand(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'remove [char] tags from templates that contain actual object
        'remove [char] structures from templates that are system or library objects

        'process [char] command
        Dim tagLength As Integer = 0
        Dim startPos As Integer
        Dim commandPrefix As String
        ' Stays False for any object type not tested below. GCATrait counts as a character object,
        ' SystemTrait as a library object, and a GCAModifier counts as library only when its
        ' OwnerObject is a GCALibrary.
        Dim libOnly As Boolean = False

        'determine library flag
        If TypeOf QueryObject Is GCATrait Then
            libOnly = False
        ElseIf TypeOf QueryObject Is SystemTrait Then
            libOnly = True
        ElseIf TypeOf QueryObject Is GCAModifier Then
            If TypeOf CType(QueryObject, GCA5Engine.GCAModifier).OwnerObject Is GCALibrary Then
                libOnly = True
            Else
                libOnly = False
            End If
        End If

        ' The prefix has no closing bracket, so it matches tags that carry text after the command
        ' name, such as `[char some text]`.
        commandPrefix = "[char"
        tagLength = Len(commandPrefix)

        ' Searching the lowercased copy makes the tag case-insensitive; InStr returns a 1-based
        ' position, or 0 when there is no match.
        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find enclosing brackets
            Dim endPos As Integer = GCA5Engine.FindClosingContainer(template, GCA5Engine.MatchContainers.SquareBrackets, GCA5Engine.MatchContainers.Ignore, startPos + 1)
            ' endPos is treated as the 1-based position of the ']' that closes this tag, so Mid
            ' from startPos through endPos is the whole block.
            If endPos > 0 Then
                Dim s2Replace As String = Mid(template, startPos, endPos - startPos + 1)
                ' The closing bracket is removed before the opening tag because removing the
                ' prefix first would shift endPos by five characters. For "[char x]", startPos=1
                ' and endPos=8: removing index 7 gives "[char x", and removing 5 characters at
                ' index 0 gives " x", leading space included.
                If libOnly = False Then
                    'remove closing bracket
                    template = template.Remove(endPos - 1, 1)
                    'remove opening bracket
                    template = template.Remove(startPos - 1, tagLength)
                Else
                    'replace with empty string
                    GCA5Engine.ReplaceAll(template, s2Replace, "")
                End If
            Else
                ' An unclosed tag stops the pass after a high-priority notice, and every later
                ' `[char` in the template is left as it is.
                GCA5Engine.Notify("[CHAR] block: Info display template is missing closing ']' character.", Priority.High)
                Exit While
            End If
            ' The search restarts from the beginning because the template has changed length; the
            ' loop ends because each pass removes the occurrence it found.
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Handles the ALT form `[char]...[endchar]`: a character object keeps the text between the
    ''' tags, and a library or system object loses the whole span, tags included.
    ''' </summary>
    Public Function ProcessViewInfoTemplateCharCommandALT(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'remove [char] [endchar] tags from templates that contain actual object
        'remove [char] [endchar] structures from templates that are system or library objects

        'process [char]...[endchar] command
        Dim commandSuffix As String = "[endchar]"
        Dim commandSuffixLen As Integer = Len(commandSuffix)
        Dim tagLength As Integer = 0
        Dim startPos, endPos As Integer
        Dim commandPrefix As String
        Dim libOnly As Boolean = False

        'determine library flag
        If TypeOf QueryObject Is GCATrait Then
            libOnly = False
        ElseIf TypeOf QueryObject Is SystemTrait Then
            libOnly = True
        ElseIf TypeOf QueryObject Is GCAModifier Then
            If TypeOf CType(QueryObject, GCA5Engine.GCAModifier).OwnerObject Is GCALibrary Then
                libOnly = True
            Else
                libOnly = False
            End If
        End If

        ' Unlike the bracket form, the opening tag here must be exactly "[char]", so tagLength is
        ' 6.
        commandPrefix = "[char]"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find matching closing tag
            endPos = InStr(startPos + 1, template.ToLower, commandSuffix)
            ' If no "[endchar]" follows, InStr returns 0 and the pass stops silently, with no
            ' notice.
            If endPos <= startPos Then Exit While

            ' The span runs from the opening '[' through the end of the suffix. For
            ' "[char]abc[endchar]", startPos=1 and endPos=10, giving a length of 10-1+9=18, which
            ' is the whole string.
            If libOnly Then
                Dim s2Replace As String = Mid(template, startPos, endPos - startPos + commandSuffixLen)
                'replace with empty string
                template = template.Remove(startPos - 1, endPos - startPos + commandSuffixLen)
            Else
                'remove closing tag
                template = template.Remove(endPos - 1, commandSuffixLen)
                'remove opening tag
                template = template.Remove(startPos - 1, tagLength)
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Handles the `[lib ...]` bracket form, the mirror of the char command: library and system
    ''' objects keep the contents, and character objects lose the whole block.
    ''' </summary>
    Public Function ProcessViewInfoTemplateLibCommand(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'keep [lib] [/noui] structures in templates that are system or library objects
        'remove actual objects' [lib] tags from templates

        'process [lib] command
        Dim tagLength As Integer = 0
        Dim startPos As Integer
        Dim commandPrefix As String
        ' The library test matches the char command's exactly, so the same object always takes
        ' opposite branches in the two passes.
        Dim libOnly As Boolean = False

        'determine library flag
        If TypeOf QueryObject Is GCATrait Then
            libOnly = False
        ElseIf TypeOf QueryObject Is SystemTrait Then
            libOnly = True
        ElseIf TypeOf QueryObject Is GCAModifier Then
            If TypeOf CType(QueryObject, GCA5Engine.GCAModifier).OwnerObject Is GCALibrary Then
                libOnly = True
            Else
                libOnly = False
            End If
        End If

        commandPrefix = "[lib"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find enclosing brackets
            Dim endPos As Integer = GCA5Engine.FindClosingContainer(template, GCA5Engine.MatchContainers.SquareBrackets, GCA5Engine.MatchContainers.Ignore, startPos + 1)
            If endPos > 0 Then
                Dim s2Replace As String = Mid(template, startPos, endPos - startPos + 1)
                ' As in the char pass, the closing bracket goes first so that startPos still
                ' points at the opening tag when it is removed.
                If libOnly Then
                    'remove closing bracket
                    template = template.Remove(endPos - 1, 1)
                    'remove opening bracket
                    template = template.Remove(startPos - 1, tagLength)
                Else
                    'replace with empty string
                    GCA5Engine.ReplaceAll(template, s2Replace, "")
                End If
            Else
                GCA5Engine.Notify("[LIB] block: Info display template is missing closing ']' character.", Priority.High)
                Exit While
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Handles the ALT form `[lib]...[endlib]`: a library or system object keeps the text between
    ''' the tags, and a character object loses the whole span.
    ''' </summary>
    Public Function ProcessViewInfoTemplateLibCommandALT(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'remove [lib] [endlib] structures from templates that contain actual object
        'remove [lib] tags from templates that are system or library objects

        'process [lib]...[endlib] command
        Dim commandSuffix As String = "[endlib]"
        Dim commandSuffixLen As Integer = Len(commandSuffix)
        Dim tagLength As Integer = 0
        Dim startPos, endPos As Integer
        Dim commandPrefix As String
        Dim libOnly As Boolean = False

        'determine library flag
        If TypeOf QueryObject Is GCATrait Then
            libOnly = False
        ElseIf TypeOf QueryObject Is SystemTrait Then
            libOnly = True
        ElseIf TypeOf QueryObject Is GCAModifier Then
            If TypeOf CType(QueryObject, GCA5Engine.GCAModifier).OwnerObject Is GCALibrary Then
                libOnly = True
            Else
                libOnly = False
            End If
        End If

        commandPrefix = "[lib]"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find matching closing tag
            endPos = InStr(startPos + 1, template.ToLower, commandSuffix)
            ' A "[lib]" with no "[endlib]" after it ends the pass silently, and that tag and any
            ' later ones stay in the output.
            If endPos <= startPos Then Exit While

            ' Removing the suffix before the prefix keeps startPos valid, the same as in the ALT
            ' char pass.
            If libOnly Then
                'remove closing tag
                template = template.Remove(endPos - 1, commandSuffixLen)
                'remove opening tag
                template = template.Remove(startPos - 1, tagLength)
            Else
                Dim s2Replace As String = Mid(template, startPos, endPos - startPos + commandSuffixLen)
                'replace with empty string
                template = template.Remove(startPos - 1, endPos - startPos + commandSuffixLen)
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Handles `[notempty var = text]`: the whole block becomes text when var evaluates to
    ''' something other than empty or "0", and is removed otherwise.
    ''' </summary>
    Public Function ProcessViewInfoTemplateNotEmptyCommand(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'process [notempty /varname = text to insert] on value not empty
        Dim tagLength As Integer = 0
        Dim startPos As Integer
        Dim commandPrefix As String


        commandPrefix = "[notempty"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find enclosing brackets
            Dim endPos As Integer = GCA5Engine.FindClosingContainer(template, GCA5Engine.MatchContainers.SquareBrackets, GCA5Engine.MatchContainers.Ignore, startPos + 1)
            If endPos > 0 Then
                Dim s2Replace As String = Mid(template, startPos, endPos - startPos + 1)
                ' s2Keep starts as the block without its final ']', and the next step strips the
                ' command name. For "[notempty cost=$%cost%]" this leaves "cost=$%cost%".
                Dim s2Keep As String = GCA5Engine.RemoveFromEnd(s2Replace, "]", True)

                'get rid of the command name and trim
                s2Keep = Mid(s2Keep, tagLength + 1).Trim

                'drop the part before the = and keep the part after the =, checking for variable insertion
                Dim tagSeparator As Integer = InStr(s2Keep, "=")
                ' Only the first '=' splits the block, so the inserted text may contain further
                ' '=' signs.
                If tagSeparator > 0 Then
                    ' varName is not trimmed, so "cost = x" passes "cost " with its trailing space
                    ' to VariablizedTagItem. Continuing the example, varName is "cost" and s2Keep
                    ' becomes "$%cost%"; any % variables in it are filled in later by
                    ' ProcessViewInfoTemplateTagVariables.
                    Dim varName As String = Left(s2Keep, tagSeparator - 1)
                    s2Keep = Mid(s2Keep, tagSeparator + 1)
                    Dim tagVar As String = VariablizedTagItem(QueryObject, varName)
                    ' Both an empty result and "0" count as empty. ReplaceAll changes every
                    ' identical copy of the block at once, so duplicates cost only one evaluation.
                    If tagVar = "" OrElse tagVar = "0" Then
                        'replace with empty string
                        GCA5Engine.ReplaceAll(template, s2Replace, "")
                    Else
                        'replace with s2Keep
                        GCA5Engine.ReplaceAll(template, s2Replace, s2Keep)
                    End If
                Else
                    ' A block without '=' ends the pass with a notice, and the block stays in the
                    ' output as written.
                    GCA5Engine.Notify("[NotEmpty] block: Info display template is missing closing '=' character.", Priority.High)
                    Exit While
                End If
            Else
                GCA5Engine.Notify("[NotEmpty] block: Info display template is missing closing ']' character.", Priority.High)
                Exit While
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Handles the ALT form `[notempty tag]text[end]`: the text stays when the tag evaluates to
    ''' non-empty and is removed, tags included, when it evaluates to empty or "0".
    ''' </summary>
    Public Function ProcessViewInfoTemplateNotEmptyCommandALT(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'process [notempty #tagname] some text to insert [end]
        Dim closingText As String = "[end]"
        Dim closingTextLen As Integer = Len(closingText)
        Dim tagLength As Integer = 0
        Dim startPos, endPos As Integer
        Dim commandPrefix As String
        Dim findPattern As String

        commandPrefix = "[notempty"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find closing bracket
            endPos = InStr(startPos + 1, template.ToLower, "]")
            ' endPos is the first ']' after the opening '[', so the tag name cannot itself contain
            ' a bracket. For "[notempty #cost]" at position 1, endPos is 16.
            If endPos <= startPos Then
                Exit While
            Else
                ' findPattern is only the opening tag. With its ']' and the command name stripped,
                ' s2Keep becomes the tag name that is evaluated, such as "#cost".
                findPattern = Mid(template, startPos, endPos - startPos + 1)
                Dim s2Keep As String = GCA5Engine.RemoveFromEnd(findPattern, "]", True)

                'get rid of the command name and trim
                s2Keep = Mid(s2Keep, tagLength + 1).Trim

                'evaluate the tag
                Dim tagValue As String = VariablizedTagItem(QueryObject, s2Keep)

                'find matching closing tag
                Dim closeTagMarker As Integer = InStr(endPos + 1, template.ToLower, closingText)

                ' A missing "[end]" returns 0, which is below endPos and ends the pass. Otherwise
                ' the first "[end]" after the opening tag closes this block.
                If closeTagMarker < endPos Then
                    'no closing marker found
                    Exit While
                ElseIf tagValue = "" OrElse tagValue = "0" Then
                    'remove the whole block
                    findPattern = Mid(template, startPos, closeTagMarker - startPos + closingTextLen)
                    ' The removal length runs from the opening '[' through the end of "[end]". The
                    ' other branch removes "[end]" first and then the opening tag, whose length is
                    ' endPos-startPos+1, which is 16 in the example.
                    template = template.Remove(startPos - 1, closeTagMarker - startPos + closingTextLen)
                Else
                    'remove closing tag
                    template = template.Remove(closeTagMarker - 1, closingTextLen)
                    'remove opening tag
                    template = template.Remove(startPos - 1, endPos - startPos + 1)
                End If
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Handles `[empty var = text]`, the inverse of the not-empty command: the text is inserted
    ''' only when var evaluates to empty or "0".
    ''' </summary>
    Public Function ProcessViewInfoTemplateEmptyCommand(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'process [Empty var = texttoinsert] if tag value = empty or 0
        Dim tagLength As Integer = 0
        Dim startPos As Integer
        Dim commandPrefix As String


        commandPrefix = "[empty"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find enclosing brackets
            Dim endPos As Integer = GCA5Engine.FindClosingContainer(template, GCA5Engine.MatchContainers.SquareBrackets, GCA5Engine.MatchContainers.Ignore, startPos + 1)
            If endPos > 0 Then
                Dim s2Replace As String = Mid(template, startPos, endPos - startPos + 1)
                Dim s2Keep As String = GCA5Engine.RemoveFromEnd(s2Replace, "]", True)

                'get rid of the command name and trim
                s2Keep = Mid(s2Keep, tagLength + 1).Trim

                'drop the part before the = and keep the part after the =, checking for variable insertion
                Dim tagSeparator As Integer = InStr(s2Keep, "=")
                If tagSeparator > 0 Then
                    Dim varName As String = Left(s2Keep, tagSeparator - 1)
                    s2Keep = Mid(s2Keep, tagSeparator + 1)
                    Dim tagVar As String = VariablizedTagItem(QueryObject, varName)
                    ' The branch is swapped relative to ProcessViewInfoTemplateNotEmptyCommand;
                    ' parsing and error handling are the same as there.
                    If tagVar = "" OrElse tagVar = "0" Then
                        'replace with s2Keep
                        GCA5Engine.ReplaceAll(template, s2Replace, s2Keep)
                    Else
                        'replace with empty string
                        GCA5Engine.ReplaceAll(template, s2Replace, "")
                    End If
                Else
                    GCA5Engine.Notify("[Empty] block: Info display template is missing closing '=' character.", Priority.High)
                    Exit While
                End If
            Else
                GCA5Engine.Notify("[Empty] block: Info display template is missing closing ']' character.", Priority.High)
                Exit While
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Handles the ALT form `[empty tag]text[end]`, the inverse of the ALT not-empty pass: the text
    ''' stays only when the tag is empty or "0".
    ''' </summary>
    Public Function ProcessViewInfoTemplateEmptyCommandALT(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'process [empty #tagname] some text to insert [end]
        Dim closingText As String = "[end]"
        Dim closingTextLen As Integer = Len(closingText)
        Dim tagLength As Integer = 0
        Dim startPos, endPos As Integer
        Dim commandPrefix As String
        Dim findPattern As String

        commandPrefix = "[empty"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find closing bracket
            endPos = InStr(startPos + 1, template.ToLower, "]")
            If endPos <= startPos Then
                Exit While
            Else
                findPattern = Mid(template, startPos, endPos - startPos + 1)
                Dim s2Keep As String = GCA5Engine.RemoveFromEnd(findPattern, "]", True)

                'get rid of the command name and trim
                s2Keep = Mid(s2Keep, tagLength + 1).Trim

                'evaluate the tag
                Dim tagValue As String = VariablizedTagItem(QueryObject, s2Keep)

                'find matching closing tag
                Dim closeTagMarker As Integer = InStr(endPos + 1, template.ToLower, closingText)

                ' The empty case keeps the contents by removing "[end]" first and then the opening
                ' tag; the non-empty case removes the whole span.
                If closeTagMarker < endPos Then
                    'no closing marker found
                    Exit While
                ElseIf tagValue = "" OrElse tagValue = "0" Then
                    'remove closing tag
                    template = template.Remove(closeTagMarker - 1, closingTextLen)
                    'remove opening tag
                    template = template.Remove(startPos - 1, endPos - startPos + 1)
                Else
                    'remove the whole block
                    findPattern = Mid(template, startPos, closeTagMarker - startPos + closingTextLen)
                    template = template.Remove(startPos - 1, closeTagMarker - startPos + closingTextLen)
                End If
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Returns the base size for `[size]` commands in half-point units, twice the point size. It
    ''' falls back to 20 whenever the main form, its display configuration or its font is missing.
    ''' </summary>
    Public Function ViewInfoDefaultFontSize() As Single
        If frmMain Is Nothing Then
            Return 20
        End If
        If frmMain.DisplayConfig Is Nothing Then
            Return 20
        End If
        If frmMain.DisplayConfig.DisplayFont Is Nothing Then
            Return 20
        End If
        ' The display font's size in points is first raised to the user's preferred minimum, if
        ' UIConfig exists.
        Dim result As Single = frmMain.DisplayConfig.DisplayFont.SizeInPoints
        If UIConfig IsNot Nothing Then
            If result < UIConfig.PreferredRTFMinimumFontSize Then
                result = UIConfig.PreferredRTFMinimumFontSize
            End If
        End If
        ' Doubling converts points to half-points. For example, a 9-point font gives 18, and an
        ' 8-point font with a minimum of 10 gives 20.
        result = result * 2
        ' Whatever the font and minimum settings, the result is never below 18, so a 7-point font
        ' with no minimum gives 14, which is raised to 18.
        If result < 18 Then
            result = 18
        End If
        Return result
    End Function

    ''' <summary>
    ''' Handles `[size +n]`, `[size -n]` and `[size *n]`: each block is replaced by the base font
    ''' size adjusted by n and rounded to an integer. QueryObject is not used.
    ''' </summary>
    Public Function ProcessViewInfoTemplateSizeCommand(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'process [size +|-|* n] adjust font
        Dim tagLength As Integer = 0
        Dim startPos As Integer
        Dim commandPrefix As String
        ' The base is read once per call, so every block is adjusted from the same base and blocks
        ' do not add up.
        Dim baseFontSize As Single = ViewInfoDefaultFontSize()

        commandPrefix = "[size"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find enclosing brackets
            Dim endPos As Integer = GCA5Engine.FindClosingContainer(template, GCA5Engine.MatchContainers.SquareBrackets, GCA5Engine.MatchContainers.Ignore, startPos + 1)
            If endPos > 0 Then
                Dim s2Replace As String = Mid(template, startPos, endPos - startPos + 1)
                Dim s2Keep As String = GCA5Engine.RemoveFromEnd(s2Replace, "]", True)

                'get rid of the command name and trim
                s2Keep = Mid(s2Keep, tagLength + 1).Trim

                'separate the operator from the value to apply
                Dim result2 As Single = baseFontSize
                ' The first character after the trimmed command name is the operator, and the rest
                ' is the number. With a base of 20, "[size *1.5]" gives 30 and "[size -2]" gives
                ' 18.
                Dim operator1 As String = Left(s2Keep, 1)
                s2Keep = Mid(s2Keep, 2)

                ' A number CSng cannot parse is ignored, and an unknown operator matches no case;
                ' in both cases the base is used unchanged. CInt then rounds to the nearest
                ' integer, with halves going to the even neighbour, so 22.5 becomes 22.
                Try
                    Select Case operator1
                        Case "+"
                            result2 += CSng(s2Keep)
                        Case "-"
                            result2 -= CSng(s2Keep)
                        Case "*"
                            result2 *= CSng(s2Keep)
                    End Select
                Catch ex As Exception
                End Try
                'replacement text becomes the resulting font size
                GCA5Engine.ReplaceAll(template, s2Replace, CInt(result2).ToString)
            Else
                GCA5Engine.Notify("[SIZE]: Info display template is missing closing ']' character.", Priority.High)
                Exit While
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' ALT form of the size command. It takes the first ']' after "[size" rather than a matched
    ''' bracket, and a missing bracket ends the pass silently instead of raising a notice.
    ''' </summary>
    Public Function ProcessViewInfoTemplateSizeCommandALT(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        'process [size +|-|* n] adjust font
        Dim closingTag As String = "[end]"
        Dim closingTagLen As Integer = Len(closingTag)
        Dim tagLength As Integer = 0
        Dim startPos, endPos As Integer
        Dim commandPrefix As String
        Dim findPattern As String
        Dim baseFontSize As Single = ViewInfoDefaultFontSize()

        commandPrefix = "[size"
        tagLength = Len(commandPrefix)

        startPos = InStr(template.ToLower, commandPrefix)

        While startPos > 0
            'find closing bracket
            endPos = InStr(startPos + 1, template.ToLower, "]")
            ' The arithmetic and replacement are the same as in
            ' ProcessViewInfoTemplateSizeCommand; every copy of the same tag text gets the same
            ' number.
            If endPos > startPos Then
                findPattern = Mid(template, startPos, endPos - startPos + 1)
                Dim s2Keep As String = GCA5Engine.RemoveFromEnd(findPattern, "]", True)

                'get rid of the command name and trim
                s2Keep = Mid(s2Keep, tagLength + 1).Trim

                'separate the operator from the value to apply
                Dim result2 As Single = baseFontSize
                Dim operator1 As String = Left(s2Keep, 1)
                s2Keep = Mid(s2Keep, 2)

                Try
                    Select Case operator1
                        Case "+"
                            result2 += CSng(s2Keep)
                        Case "-"
                            result2 -= CSng(s2Keep)
                        Case "*"
                            result2 *= CSng(s2Keep)
                    End Select
                Catch ex As Exception
                End Try

                'replacement text becomes the resulting font size
                GCA5Engine.ReplaceAll(template, findPattern, CInt(result2).ToString)
            Else
                Exit While
            End If
            startPos = InStr(template.ToLower, commandPrefix)
        End While

        Return template
    End Function

    ''' <summary>
    ''' Runs the bracket-form passes in order. Library and char blocks are resolved first, so any
    ''' command inside a removed block is discarded without being evaluated. Tag variables come
    ''' last, so % variables inside kept conditional text are still filled in.
    ''' </summary>
    Public Function ProcessViewInfoTemplate(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        template = ProcessViewInfoTemplateLibCommand(QueryObject, template)
        template = ProcessViewInfoTemplateCharCommand(QueryObject, template)
        template = ProcessViewInfoTemplateSizeCommand(QueryObject, template)
        template = ProcessViewInfoTemplateNotEmptyCommand(QueryObject, template)
        template = ProcessViewInfoTemplateEmptyCommand(QueryObject, template)
        template = ProcessViewInfoTemplateTagVariables(QueryObject, template)
        Return template
    End Function

    ''' <summary>
    ''' Same pipeline for the ALT tag forms, ending with the same shared tag-variable pass.
    ''' </summary>
    Public Function ProcessViewInfoTemplateALT(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        template = ProcessViewInfoTemplateLibCommandALT(QueryObject, template)
        template = ProcessViewInfoTemplateCharCommandALT(QueryObject, template)
        template = ProcessViewInfoTemplateSizeCommandALT(QueryObject, template)
        template = ProcessViewInfoTemplateNotEmptyCommandALT(QueryObject, template)
        template = ProcessViewInfoTemplateEmptyCommandALT(QueryObject, template)
        template = ProcessViewInfoTemplateTagVariables(QueryObject, template)
        Return template
    End Function

    ''' <summary>
    ''' %page% and %needs% get their RTF formatting before the engine's general tag replacement runs
    ''' over the rest of the template.
    ''' </summary>
    Public Function ProcessViewInfoTemplateTagVariables(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        template = ProcessViewInfoVarPageLinks(QueryObject, template)
        template = ProcessViewInfoVarNeeds(QueryObject, template)
        template = GCA5Engine.ReplaceTemplateTagVariables(QueryObject, template, False)
        Return template
    End Function

    ''' <summary>
    ''' Replaces %needs% with the object's "needs" tag, with each '|' turned into an RTF group that
    ''' shows "or" in colour-table entry 2. For example, "A|B" becomes "A{\cf2 or}B".
    ''' </summary>
    Public Function ProcessViewInfoVarNeeds(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        Dim varLoc As Integer
        Dim needs As String = ""
        Const tagVar As String = "%needs%"
        varLoc = InStr(template, tagVar)

        If varLoc > 0 Then
            ' The tag is looked up only when the template uses %needs%; an empty tag replaces the
            ' variable with nothing.
            needs = QueryObject.TagItem("needs")
            GCA5Engine.ReplaceAll(needs, "|", "{\cf2 or}")
            GCA5Engine.ReplaceAll(template, tagVar, needs)
        End If
        Return template
    End Function

    ''' <summary>
    ''' Replaces %page% with the object's comma-separated page references. References whose book has
    ''' a PDF become RTF groups in colour-table entry 6, optionally underlined and bold; the others
    ''' are copied as plain text.
    ''' </summary>
    Public Function ProcessViewInfoVarPageLinks(ByVal QueryObject As ITaggedObject, ByVal template As String) As String
        Dim varLoc As Integer
        Dim result As New Text.StringBuilder(256)
        Const linkText As String = "%page%"
        Dim linked As String = ""
        Dim page As String = ""

        varLoc = InStr(template, linkText)

        If varLoc > 0 Then
            'determine if tag is defined as a link (Page={page})
            page = QueryObject.TagItem("page")
            ' The page tag goes through GCA5Engine.CompactBas before splitting; if the result is
            ' empty, %page% is replaced with nothing.
            page = GCA5Engine.CompactBas(page)

            'if page is not empty
            If page <> "" Then
                'split the page attribute into any page numbers or modifiers that are addresses
                Dim pages() As String = Split(page, ",")
                'for each page or modifier address 
                For i As Integer = 0 To UBound(pages)
                    ' Each entry is trimmed, and blank entries between commas are skipped.
                    Dim currentcode As String = pages(i).Trim
                    If currentcode <> "" Then
                        Dim ref As New GCA5Engine.PageCodeRef
                        ref.SetBookAndPage(currentcode)
                        ' The book and page parsed from the entry decide the format; only a book
                        ' with a non-empty PDF value makes the entry a link.
                        If ref.Book.PDF <> "" Then
                            'if book has link (i.e. SRD, BFRPG)
                            'generate link
                            Dim styleString As String = ""
                            If modConstants.EngineConfig.PDFUnderlineLinks Then
                                styleString &= "\ul"
                            End If
                            If modConstants.EngineConfig.PDFBoldLinks Then
                                styleString &= "\b"
                            End If

                            result.Append("{" & "\cf6" & styleString & " " & currentcode & "}")
                            If i <> UBound(pages) Then
                                result.Append(", ")
                            End If
                        Else
                            result.Append(currentcode)
                            If i <> UBound(pages) Then
                                result.Append(", ")
                            End If
                        End If
                    End If
                Next
                linked = result.ToString()
            End If

            ' Every %page% occurrence gets the same joined text.
            GCA5Engine.ReplaceAll(template, linkText, linked)
        End If

        Return template
    End Function

#End Region
End Module
