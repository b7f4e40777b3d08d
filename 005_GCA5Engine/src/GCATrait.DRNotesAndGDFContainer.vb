Partial Public Class GCATrait
    Implements ITaggedObject
    Implements ICollectibleObject  ' This object can be held in a collection.
    Implements IModifiableObject  ' This object can carry modifiers.

#Region " Private Data "

#End Region

#Region " Public Data "

#End Region

#Region " Revert Guidance (DR) "

    ' Discretionary Rolls, or guidance notes for when the character reverts to
    ' the trait. Cannot reference other traits.

    ''' <summary>
    '''     Returns a copy of the guidance notes.
    ''' </summary>
    ''' <returns></returns>
    Public Function DRNotesCollection() As Collection

        ' A new collection, so callers can add or remove items without touching DRNotes. The
        ' notes themselves are the same objects.
        Dim lcolReturn As New Collection
        Dim lobjNote As Object

        If DRNotes.Count > 0 Then
            For Each lobjNote In DRNotes
                lcolReturn.Add(lobjNote)
            Next
        End If

        Return lcolReturn
    End Function

    ''' <summary>
    '''     Returns all guidance notes as one string, joined by the separator.
    ''' </summary>
    ''' <param name="Sep"></param>
    ''' <returns></returns>
    Public Function DRNotesText(Optional ByVal Sep As String = " • ") As String

        If DRNotes.Count = 0 Then Return ""
        If DRNotes.Count = 1 Then Return CStr(DRNotes(1))

        Dim lngCounter As Integer
        Dim lstrReturn As String = CStr(DRNotes(1))

        ' Collection indexes are 1-based. Notes "a", "b", "c" with the default separator give
        ' "a • b • c".
        For lngCounter = 2 To DRNotes.Count
            lstrReturn = lstrReturn & Sep & DRNotes(lngCounter)
        Next

        Return lstrReturn
    End Function

    ''' <summary>
    '''     Returns the guidance note at the given position (1 based), or
    '''     an empty string if there is none.
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <returns></returns>
    Public Function DRNote(ByVal Index As Integer) As String

        ' Positions are 1-based like the Collection. 0, negatives and values past the count
        ' return "" instead of raising an error.
        If Index < 1 Then Return ""
        If Index > DRNotes.Count Then Return ""

        Return CStr(DRNotes(Index))
    End Function

#End Region

#Region " Display "

    ''' <summary>
    '''     Returns True if the trait has, or may have, subtraits.
    ''' </summary>
    ''' <returns></returns>
    Public Function IsCollapsible() As Boolean
        ' A "pkids" tag counts even before any Children are loaded.
        If TagItem("pkids") <> "" OrElse Children.Count() > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    '''     Returns True if the trait is marked as hidden.
    ''' </summary>
    ''' <returns></returns>
    Public Function IsHidden() As Boolean
        If TagItem("hide") <> "" Then
            Return True
        End If
        Return False
    End Function

    Public Function IsModeTag(ByVal TagName As String) As Boolean
        ' Needs MyOwner to be set.
        Return MyOwner.IsModeTag(TagName)
    End Function

#End Region

#Region " Group Information "

    ''' <summary>
    '''     Rebuilds the list of groups this trait belongs to, from its own group tag
    '''     and from the groups defined on the owner.
    ''' </summary>
    Public Sub FindGroupsIBelongTo()

        ' Cleared first so repeated calls do not pile up old groups.
        GroupsIBelongTo.Clear()

        Dim lgrpGroup As Group
        Dim lstrGroups As String = TagItem("group")
        Dim lngCounter As Integer
        Dim lstrGroupName As String
        Dim lstrNameExt As String
        Dim lstrName As String
        Dim larrGroups() As String

        ' Groups named by the trait itself.
        If lstrGroups <> "" Then
            larrGroups = modTools.ParseArray(lstrGroups, ",", ParserMatch.BracesParensQuotes)
            For Each lstrGroupName In larrGroups
                modTools.RemoveQuotes(lstrGroupName)
                modTools.RemoveBraces(lstrGroupName)
                ' Tag names are compared lowercase with a leading "gr:" removed, so
                ' "GR:Weapons" and "weapons" both give the group "weapons".
                lstrGroupName = lstrGroupName.Trim.ToLower
                If lstrGroupName.StartsWith("gr:") Then
                    lstrGroupName = Mid(lstrGroupName, 4)
                End If
                ' The name is also the key. Adding a key twice raises an error in a
                ' Collection, and string keys there ignore case, so this check also stops
                ' duplicates between tag groups and owner groups.
                If Not GroupsIBelongTo.Contains(lstrGroupName) Then
                    GroupsIBelongTo.Add(lstrGroupName, lstrGroupName)
                End If
            Next
        End If

        ' Lowercased once, outside the loops.
        lstrName = Name.ToLower
        lstrNameExt = NameExt.ToLower

        ' Groups of the owner that list this trait.
        For Each lstrGroupName In Owner.Groups.AllGroupNames()
            lgrpGroup = Owner.Groups(lstrGroupName)
            ' Owner groups that come back as Nothing are skipped.
            If lgrpGroup IsNot Nothing Then
                ' Group entries are indexed from 1.
                For lngCounter = 1 To lgrpGroup.Count()
                    ' An entry matches when its ItemType is equal and its name matches
                    ' ignoring case. An entry with a blank NameExt matches this trait whatever
                    ' its NameExt.
                    If ItemType = lgrpGroup(lngCounter).ItemType AndAlso lstrName = lgrpGroup(lngCounter).Name.ToLower Then
                        If lstrNameExt = lgrpGroup(lngCounter).NameExt.ToLower OrElse lgrpGroup(lngCounter).NameExt = "" Then
                            If Not GroupsIBelongTo.Contains(lstrGroupName) Then
                                GroupsIBelongTo.Add(lstrGroupName, lstrGroupName)
                            End If
                        End If
                    End If
                Next
            End If
        Next

    End Sub

#End Region

End Class

''' <summary>
''' One [block] or &lt;category&gt; header with its line range in the container. Blocks hold
''' their categories in CategoryBlocks; categories hold none.
''' </summary>
Public Class GDFBlockInfo

#Region " Properties "

    Private MyName As String = ""
    ' This is the name of the block.
    Public Property Name() As String
        Get
            Return MyName
        End Get
        Set(ByVal value As String)
            MyName = value
            ' Only names starting with [ set a BlockType. A < category name leaves it as it
            ' was, which is "" for a new instance.
            If MyName.StartsWith("[") Then
                BlockType = modHelperFunctions.GetGDFBlockTypeFromBlockName(MyName)
            End If
        End Set
    End Property

    ' This is the start line of the block.
    Public Property FirstLine() As Integer = 0

    ' This is the end of the block.
    Public Property LastLine() As Integer = 0

    ' This is the type of block this is.
    Public Property BlockType() As String = ""

#End Region

#Region " Sub-Blocks "

    ' This only applies to <CATEGORY> blocks.
    ' It holds references to all the subblocks owned by this block.
    Public CategoryBlocks As New Collection

    ''' <summary>
    '''     Returns every child block that matches the specified name.
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllMatchingCategoryBlocks(ByVal BlockName As String) As Collection

        Dim lcolMatches As New Collection
        Dim lstrTempName As String = BlockName.ToLower
        Dim lgdfBlock As GDFBlockInfo
        Dim lstrTempBlockName As String

        If Not modTools.InAngleBrackets(BlockName) Then lstrTempName = "<" & lstrTempName & ">"

        For Each lgdfBlock In CategoryBlocks

            lstrTempBlockName = lgdfBlock.Name.ToLower

            ' Does this block match the one requested?
            If lstrTempBlockName = lstrTempName Then
                lcolMatches.Add(lgdfBlock)
            End If

        Next

        ' Now lcolMatches contains every block of the
        ' type specified by BlockName.

        Return lcolMatches
    End Function

    ''' <summary>
    ''' Returns the live collection, not a copy, so changes by the caller change this block.
    ''' </summary>
    Public Function GetAllCategoryBlocks() As Collection
        Return CategoryBlocks
    End Function

    ''' <summary>
    '''     Finds the first Category that matches the name provided.
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <returns></returns>
    Public Function GetFirstMatchingCategory(ByVal BlockName As String) As GDFBlockInfo

        Dim lgdfBlock As GDFBlockInfo
        Dim lstrTempName As String
        Dim lstrTempBlockName As String
        Dim lgdfReturn As GDFBlockInfo = Nothing

        lstrTempName = BlockName.ToLower
        ' "Skills" is looked up as "<skills>". A name already in angle brackets is only
        ' lowercased. The match is exact on the full name.
        If Not modTools.InAngleBrackets(BlockName) Then lstrTempName = "<" & lstrTempName & ">"

        For Each lgdfBlock In CategoryBlocks

            lstrTempBlockName = lgdfBlock.Name.ToLower

            ' Does this block match the one requested?
            If lstrTempBlockName = lstrTempName Then
                lgdfReturn = lgdfBlock
                Exit For
            End If

        Next

        ' Nothing when no category matches.
        Return lgdfReturn
    End Function

    ''' <summary>
    '''     Finds the last Category that matches the name provided. Will not return previous
    '''     categories; only one will be returned.
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <returns></returns>
    Public Function GetLastMatchingCategory(ByVal BlockName As String) As GDFBlockInfo

        Dim lgdfBlock As GDFBlockInfo
        Dim lstrTempName As String
        Dim lstrTempBlockName As String
        Dim lgdfReturn As GDFBlockInfo = Nothing

        lstrTempName = BlockName.ToLower
        If Not modTools.InAngleBrackets(BlockName) Then lstrTempName = "<" & lstrTempName & ">"

        For Each lgdfBlock In CategoryBlocks

            lstrTempBlockName = lgdfBlock.Name.ToLower

            ' Does this block match the one requested?
            If lstrTempBlockName = lstrTempName Then
                ' There is no Exit For, so a later match replaces an earlier one and the last
                ' one wins.
                lgdfReturn = lgdfBlock
            End If

        Next

        Return lgdfReturn
    End Function


#End Region

End Class

''' <summary>
''' Holds a data file as a list of lines, plus an index of blocks and categories over them. The
''' insert and append methods change the lines and run BuildBlocks again.
''' </summary>
Public Class GDFContainer

#Region " Private Data "

    Private MyBlocks As Collection
    Private MyLines As List(Of String)
    Private MySourceFile As String
    Private MyErrorState As Boolean
#End Region

#Region " Public Properties "

    ''' <summary>
    '''     This returns the source file, if any.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property SourceFile() As String
        Get
            Return MySourceFile
        End Get
    End Property

    ''' <summary>
    '''     This returns True if there was an error, False otherwise. This value is
    '''     updated every time a public function is called, so its value should
    '''     only be acted on immediately following a call to a public function.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ErrorState() As Boolean
        Get
            Return MyErrorState
        End Get
    End Property

#End Region

#Region " Private Functions "

    ''' <summary>
    '''     You give it lines, it builds up a collection of blocks and sets pointers
    '''     to them. Every group header and block start is considered a block.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BuildBlocks()

        Dim lngCounter As Integer ' General counter.
        Dim lstrLine As String ' General storage.
        ' A new [ header closes both the current block and its category at the line before it.
        ' A new < header closes only the category. Text lines before the first header belong
        ' to no block.
        Dim lgdfCurrentSourceBlock As GDFBlockInfo = Nothing
        Dim lgdfCurrentSourceCategory As GDFBlockInfo = Nothing
        Dim lgdfTheInsert As GDFBlockInfo = Nothing
        Dim lgdfNewInfo As GDFBlockInfo = Nothing
        ' lstrLastLine lets a [ or < line that follows a line ending in "_", "," or "|" count
        ' as continued text rather than a header. This matches what Collapse would join.
        ' Without collapsing, such lines stay inside the current block.
        Dim lstrLastLine As String = ""

        ' Reset error state.
        MyErrorState = False
        MyBlocks = New Collection

        ' Walk through the lines.
        For lngCounter = 0 To MyLines.Count - 1

            ' Grab this line.
            lstrLine = MyLines(lngCounter)

            ' Is this a block start?
            If lstrLine.StartsWith("[") Then

                ' Yes. Is it the end of a function call?
                If lstrLastLine.Trim.EndsWith("_") _
                    OrElse lstrLastLine.Trim.EndsWith(",") _
                    OrElse lstrLastLine.Trim.EndsWith("|") Then
                    ' Yes. This isn't the start of a block. Continue.
                Else
                    ' No. Cap off the old blocks.
                    If lgdfCurrentSourceBlock IsNot Nothing Then lgdfCurrentSourceBlock.LastLine = lngCounter - 1
                    If lgdfCurrentSourceCategory IsNot Nothing Then lgdfCurrentSourceCategory.LastLine = lngCounter - 1

                    ' Create the new block and add it to the collection.
                    lgdfNewInfo = New GDFBlockInfo
                    ' The whole header line is stored lowercased as the name, including
                    ' anything after the closing bracket. Lookups lowercase their argument
                    ' before comparing.
                    lgdfNewInfo.Name = lstrLine.ToLower
                    ' FirstLine and LastLine are zero-based indexes into MyLines as it is now,
                    ' so after Collapse they count collapsed lines.
                    lgdfNewInfo.FirstLine = lngCounter
                    MyBlocks.Add(lgdfNewInfo)

                    ' Block is now this block.
                    lgdfCurrentSourceBlock = lgdfNewInfo
                    ' Cleared so the next [ header does not cap a category from the previous
                    ' block.
                    lgdfCurrentSourceCategory = Nothing
                End If

                ' End new block found.
            ElseIf lstrLine.StartsWith("<") Then

                ' Yes. Is it the end of a function call?
                If lstrLastLine.Trim.EndsWith("_") _
                    OrElse lstrLastLine.Trim.EndsWith(",") _
                    OrElse lstrLastLine.Trim.EndsWith("|") Then
                    ' Yes. This isn't the start of a block. Continue.
                Else
                    ' Is this the first category?
                    ' No. Cap off the previous one.
                    If lgdfCurrentSourceCategory IsNot Nothing Then lgdfCurrentSourceCategory.LastLine = lngCounter - 1

                    ' Is there a containing block?
                    If lgdfCurrentSourceBlock Is Nothing Then
                        ' A category that comes before any [ header gets a made-up "[UNKNOWN
                        ' BLOCK]" parent so that it is still recorded.
                        lgdfNewInfo = New GDFBlockInfo
                        lgdfNewInfo.Name = "[UNKNOWN BLOCK]"
                        lgdfNewInfo.FirstLine = lngCounter
                        MyBlocks.Add(lgdfNewInfo)
                        lgdfCurrentSourceBlock = lgdfNewInfo
                    End If

                    lgdfTheInsert = New GDFBlockInfo
                    lgdfTheInsert.Name = lstrLine.ToLower
                    lgdfTheInsert.FirstLine = lngCounter
                    lgdfCurrentSourceBlock.CategoryBlocks.Add(lgdfTheInsert)
                    lgdfCurrentSourceCategory = lgdfTheInsert
                End If

                ' End new category found.
            End If

            ' Save the last line.
            lstrLastLine = lstrLine

        Next

        ' Cap off the last block.
        If lgdfCurrentSourceBlock IsNot Nothing Then lgdfCurrentSourceBlock.LastLine = lngCounter - 1
        ' After the For loop lngCounter equals MyLines.Count, so the last block and category
        ' end at the final index: with 10 lines that is 9. If there are no lines, nothing is
        ' capped.
        If lgdfCurrentSourceCategory IsNot Nothing Then lgdfCurrentSourceCategory.LastLine = lngCounter - 1

    End Sub

#End Region

#Region " Public Creation And Destruction "

    Public Sub New()
        Me.MyBlocks = New Collection
        Me.MyLines = New List(Of String)
        Me.MySourceFile = ""
        Me.MyErrorState = False
    End Sub

#End Region

#Region " Public Functions "

    ''' <summary>
    '''     This reads a file, converts it into single-line GDF lines, and then builds
    '''     the blocks.
    ''' </summary>
    Public Sub ReadFile(ByVal TargetFile As String, Optional ByVal CollapseToSingleLines As Boolean = False)

        Dim lfraReader As New FileReader
        Dim lfraWriter As New FileWriter
        Dim lstrLine As String

        MyErrorState = False

        ' Make sure the file exists. If it doesn't, create it.
        MyLines = New List(Of String)
        ' Lines and blocks are reset before the file is opened. A failed open therefore leaves
        ' the container empty, with SourceFile already set to the target.
        MyBlocks = New Collection
        MySourceFile = TargetFile

        ' A missing file is created holding only the data file header block, then read back
        ' like any other file.
        If Not modTools.FileExists(TargetFile) Then

            Try
                lfraWriter.FileOpen(TargetFile, FileWriter.WriteMode.Overwrite)
            Catch ex As Exception
                MyErrorState = True
                modUIAssistance.Notify("There was a problem accessing the destination file (" & TargetFile & ")." & vbNewLine & vbNewLine & "Error: " & CStr(Err.Number) & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Red)
                MsgBox("There was a problem accessing the destination file (" & TargetFile & ")." & vbNewLine & vbNewLine & "Error: " & CStr(Err.Number) & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
                lfraWriter.FileClose()
                Exit Sub
            End Try

            lfraWriter.WriteLine(modHelperFunctions.ReturnDataFileHeaderBlock)
            lfraWriter.FileClose()
        End If

        ' Open the file.
        Try
            lfraReader.FileOpen(TargetFile)
        Catch ex As Exception
            MyErrorState = True
            modUIAssistance.Notify("There was a problem accessing the destination file (" & TargetFile & ")." & vbNewLine & vbNewLine & "Error: " & CStr(Err.Number) & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Red)
            MsgBox("There was a problem accessing the destination file (" & TargetFile & ")." & vbNewLine & vbNewLine & "Error: " & CStr(Err.Number) & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            Exit Sub
        End Try

        ' Read the lines.
        While Not lfraReader.FileEOF

            ' Get a line.
            lstrLine = lfraReader.FileNextLine

            ' Add it to the collection.
            MyLines.Add(lstrLine)
        End While
        ' Lines loaded.

        ' Close the file.
        lfraReader.FileClose()

        ' Make it single line GDF if requested.
        If CollapseToSingleLines Then Collapse()

        ' Parse the blocks.
        BuildBlocks()

    End Sub

    ''' <summary>
    '''     It assumes whoever calls it knows what they're doing.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub WriteFile()

        Dim lfraWriter As New FileWriter
        Dim lngCounter As Integer ' General.

        MyErrorState = False

        ' Open the file.
        Try
            ' Overwrites SourceFile with the lines as held now. After a ReadFile with
            ' collapsing, the file is saved in collapsed form.
            lfraWriter.FileOpen(MySourceFile, FileWriter.WriteMode.Overwrite)
        Catch ex As Exception
            MyErrorState = True
            modUIAssistance.Notify("There was a problem accessing the destination file (" & MySourceFile & ")." & vbNewLine & vbNewLine & "Error: " & CStr(Err.Number) & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Red)
            MsgBox("There was a problem accessing the destination file (" & MySourceFile & ")." & vbNewLine & vbNewLine & "Error: " & CStr(Err.Number) & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            lfraWriter.FileClose()
            Exit Sub
        End Try

        ' Write the lines.
        For lngCounter = 0 To MyLines.Count - 1
            lfraWriter.WriteLine(MyLines(lngCounter))
        Next
        ' Lines written.

        ' Close the file.
        lfraWriter.FileClose()

    End Sub


    ''' <summary>
    '''     This walks through the container, parsing as it goes. It's used to test
    '''     container operations (inserts, modifies, etc.).
    ''' </summary>
    ''' <param name="ListLines"></param>
    ''' <remarks></remarks>
    Public Sub Iterate(Optional ByVal ListLines As Boolean = False)

        Dim lgdfBlock As GDFBlockInfo
        Dim lgdfCategory As GDFBlockInfo
        Dim lngCounter As Integer

        ' Start in on the blocks.
        MyErrorState = False

        ' It's all parsed, so just parse through the result.
        For Each lgdfBlock In MyBlocks

            For Each lgdfCategory In lgdfBlock.CategoryBlocks

            Next

        Next

        ' Do we want to dump the lines out?
        If ListLines Then

            For lngCounter = 0 To MyLines.Count - 1

            Next lngCounter

        End If

    End Sub

    ''' <summary>
    '''     Given a block name like "[LANGUAGE DATA]", returns every block that
    '''     contains the matching type.
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllBlocksOfMatchingType(ByVal BlockName As String) As Collection

        ' Make a new collection.
        Dim lcolMatches As New Collection
        ' Matching is by BlockType, not name, so blocks of one type match whatever their
        ' names. Categories are not searched.
        Dim lstrBlockType As String
        Dim lgdfBlock As GDFBlockInfo

        ' Reset error state.
        MyErrorState = False

        ' Get the requested block's type.
        lstrBlockType = modHelperFunctions.GetGDFBlockTypeFromBlockName(BlockName)

        ' Now search for ALL blocks of that type.
        For Each lgdfBlock In MyBlocks

            ' Does this block match the one requested?
            If lgdfBlock.BlockType = lstrBlockType Then

                ' Yes. Add it.
                lcolMatches.Add(lgdfBlock)
            End If

        Next

        ' Now colMatches contains every block of the
        ' type specified by BlockName.

        Return lcolMatches
    End Function

    ''' <summary>
    '''     This returns the FIRST block that matches the BlockType of the
    '''     specified text. For example, ANY [LANGUAGE DATA] block will match
    '''     "[LANGUAGE DATA]", no matter its name.
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstBlockOfMatchingType(ByVal BlockName As String) As GDFBlockInfo

        Dim lstrType As String
        Dim lgdfBlock As GDFBlockInfo
        Dim lgdfReturn As GDFBlockInfo = Nothing

        ' Reset error state.
        MyErrorState = False

        ' Get the block type.
        lstrType = modHelperFunctions.GetGDFBlockTypeFromBlockName(BlockName)

        ' Find the first block of that type.
        For Each lgdfBlock In MyBlocks

            ' Does this block match the one requested?
            If lgdfBlock.BlockType = lstrType Then
                lgdfReturn = lgdfBlock
                Exit For
            End If

        Next

        Return lgdfReturn
    End Function

    ''' <summary>
    '''     This returns the LAST block that matches the BlockType of the
    '''     specified text. For example, ANY [LANGUAGE DATA] block will match
    '''     "[LANGUAGE DATA]". The last one found will be returned; a languagedata
    '''     block that appears before it will not be returned.
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastBlockOfMatchingType(ByVal BlockName As String) As GDFBlockInfo

        Dim lstrType As String
        Dim lgdfBlock As GDFBlockInfo
        Dim lgdfReturn As GDFBlockInfo = Nothing

        ' Reset error state.
        MyErrorState = False

        ' Get the block type.
        lstrType = modHelperFunctions.GetGDFBlockTypeFromBlockName(BlockName)

        ' Find the last block of that type.
        For Each lgdfBlock In MyBlocks

            ' Does this block match the one requested?
            If lgdfBlock.BlockType = lstrType Then
                ' There is no Exit For, so the last block of the type wins.
                lgdfReturn = lgdfBlock
            End If

        Next

        Return lgdfReturn
    End Function

    Public Function GetAllMatchingBlocks(ByVal BlockName As String) As Collection

        ' Make a new collection.
        Dim lcolMatches As New Collection
        Dim lstrTempName As String = BlockName.ToLower
        Dim lgdfBlock As GDFBlockInfo
        Dim lstrTempBlockName As String

        ' Reset error state.
        MyErrorState = False
        ' "Skills" becomes "[skills]", and the match is exact on the lowercased header line.
        If Not modTools.InBrackets(BlockName) Then lstrTempName = "[" & lstrTempName & "]"

        ' Now search for ALL blocks of that name.
        For Each lgdfBlock In MyBlocks

            lstrTempBlockName = lgdfBlock.Name.ToLower

            ' Does this block match the one requested?
            If lstrTempBlockName = lstrTempName Then

                ' Yes. Add it.
                lcolMatches.Add(lgdfBlock)
            End If

        Next

        ' Now colMatches contains every block with the
        ' name specified by BlockName.

        Return lcolMatches
    End Function

    Public Function GetAllBlocks() As Collection

        ' Reset error state.
        MyErrorState = False
        ' Returns the live collection, not a copy.
        Return MyBlocks
    End Function

    ''' <summary>
    '''     Finds the first block that matches the name provided.
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <returns></returns>
    Public Function GetFirstMatchingBlock(ByVal BlockName As String) As GDFBlockInfo

        Dim lgdfBlock As GDFBlockInfo
        Dim lstrTempName As String
        Dim lstrTempBlockName As String
        Dim lgdfReturn As GDFBlockInfo = Nothing

        ' Reset error state.
        MyErrorState = False
        lstrTempName = BlockName.ToLower
        If Not modTools.InBrackets(BlockName) Then lstrTempName = "[" & lstrTempName & "]"

        ' Find the first block with that name.
        For Each lgdfBlock In MyBlocks

            lstrTempBlockName = lgdfBlock.Name.ToLower

            ' Does this block match the one requested?
            If lstrTempBlockName = lstrTempName Then
                lgdfReturn = lgdfBlock
                Exit For
            End If

        Next

        Return lgdfReturn
    End Function

    ''' <summary>
    '''     Finds the last block that matches the name provided. Will not return previous
    '''     blocks; only one will be returned.
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <returns></returns>
    Public Function GetLastMatchingBlock(ByVal BlockName As String) As GDFBlockInfo

        Dim lgdfBlock As GDFBlockInfo
        Dim lstrTempName As String
        Dim lstrTempBlockName As String
        Dim lgdfReturn As GDFBlockInfo = Nothing

        ' Reset error state.
        MyErrorState = False

        lstrTempName = BlockName.ToLower
        If Not modTools.InBrackets(BlockName) Then lstrTempName = "[" & lstrTempName & "]"

        ' Find the last block with that name.
        For Each lgdfBlock In MyBlocks

            lstrTempBlockName = lgdfBlock.Name.ToLower

            ' Does this block match the one requested?
            If lstrTempBlockName = lstrTempName Then
                ' There is no Exit For, so the last match wins.
                lgdfReturn = lgdfBlock
            End If

        Next

        Return lgdfReturn
    End Function

    Public Function InsertLinesBefore(ByVal NewLines As String, ByVal LineToAddBefore As Integer) As Boolean

        Dim lstrTempLines As String
        Dim larrLines() As String
        Dim lngCounter As Integer
        Dim lsngCounter As Integer
        Dim lblnAdded As Boolean = False
        Dim lstrNewLines As List(Of String)

        ' Reset error state.
        MyErrorState = False

        ' Keep the insertion point inside the lines.
        If LineToAddBefore < 0 Then LineToAddBefore = 0


        ' Now walk each line. Each "\n\" will be treated as a new line. Get rid of any \r's.
        lstrTempLines = Replace(NewLines, vbNewLine, vbLf)
        ' vbNewLine is replaced first so a CR LF pair becomes one break rather than two. A
        ' lone CR then counts as a break too. An empty NewLines still yields one empty line.
        lstrTempLines = Replace(lstrTempLines, vbCr, vbLf)
        larrLines = Split(lstrTempLines, vbLf)
        For lsngCounter = 0 To UBound(larrLines)

        Next

        ' Now we have the lines to insert. Create a new list, add our new lines,
        lstrNewLines = New List(Of String)

        ' Lines are inserted only when LineToAddBefore hits an existing index. Past the end,
        ' or on an empty container, nothing is added, False is returned and the lines stay as
        ' they were.
        For lngCounter = 0 To MyLines.Count - 1

            ' Add them before the line specified.
            If lngCounter = LineToAddBefore Then
                For lsngCounter = 0 To UBound(larrLines)
                    ' The new lines go in as given and are not collapsed.
                    lstrNewLines.Add(larrLines(lsngCounter))
                Next
                lblnAdded = True
            End If

            ' Now add the current line.
            lstrNewLines.Add(MyLines(lngCounter))

        Next

        If lblnAdded Then
            ' Update the internal lines data and parse the result.
            MyLines = lstrNewLines
            BuildBlocks()
        End If

        Return lblnAdded
    End Function

    Public Function InsertLinesAfter(ByVal NewLines As String, ByVal LineToAddAfter As Integer) As Boolean

        Dim lstrTempLines As String
        Dim larrLines() As String
        Dim lngCounter As Integer
        Dim lsngCounter As Integer
        Dim lblnAdded As Boolean = False
        Dim lstrNewLines As List(Of String)

        ' Reset error state.
        MyErrorState = False

        ' Keep the insertion point inside the lines.
        If LineToAddAfter > MyLines.Count - 1 Then LineToAddAfter = MyLines.Count - 1

        ' Now walk each line. Each "\n\" will be treated as a new line. Get rid of any \r's.
        lstrTempLines = Replace(NewLines, vbNewLine, vbLf)
        lstrTempLines = Replace(lstrTempLines, vbCr, vbLf)
        larrLines = Split(lstrTempLines, vbLf)
        For lsngCounter = 0 To UBound(larrLines)

        Next

        ' Now we have the lines to insert. Create a new list, add our new lines,
        lstrNewLines = New List(Of String)

        ' A value past the end was clamped to the last line, so it appends. A negative value
        ' or an empty container matches nothing and returns False.
        For lngCounter = 0 To MyLines.Count - 1

            ' Add the current line.
            lstrNewLines.Add(MyLines(lngCounter))

            ' Add them after the line specified.
            If lngCounter = LineToAddAfter Then
                For lsngCounter = 0 To UBound(larrLines)
                    lstrNewLines.Add(larrLines(lsngCounter))
                Next
                lblnAdded = True
            End If

        Next

        If lblnAdded Then
            ' Update the internal lines data and parse the result.
            MyLines = lstrNewLines
            BuildBlocks()
        End If

        Return lblnAdded
    End Function

    Public Function AppendLines(ByVal NewLines As String) As Boolean

        Dim lstrTempLines As String
        Dim larrLines() As String
        Dim lngCounter As Integer
        Dim lsngCounter As Integer
        Dim lblnAdded As Boolean = False
        Dim lstrNewLines As List(Of String)

        ' Reset error state.
        MyErrorState = False

        ' Now walk each line. Each "\n\" will be treated as a new line. Get rid of any \r's.
        lstrTempLines = Replace(NewLines, vbNewLine, vbLf)
        lstrTempLines = Replace(lstrTempLines, vbCr, vbLf)
        larrLines = Split(lstrTempLines, vbLf)
        For lsngCounter = 0 To UBound(larrLines)
        Next

        ' Now we have the lines to insert. Create a new list, add our new lines,
        lstrNewLines = New List(Of String)

        For lngCounter = 0 To MyLines.Count - 1
            ' Add the current line.
            lstrNewLines.Add(MyLines(lngCounter))
        Next

        ' Add us to the end.
        For lsngCounter = 0 To UBound(larrLines)
            lstrNewLines.Add(larrLines(lsngCounter))
        Next

        ' Always True, even when NewLines is empty.
        lblnAdded = True

        If lblnAdded Then
            ' Update the internal lines data and parse the result.
            MyLines = lstrNewLines
            BuildBlocks()
        End If

        Return lblnAdded
    End Function

    Public Function LineCount() As Integer
        MyErrorState = False
        Return MyLines.Count
    End Function

    Public Function Line(ByVal LineNumber As Integer) As String

        MyErrorState = False
        ' An out-of-range index returns "" and sets ErrorState. A blank line is also "", so
        ' check ErrorState to tell them apart.
        If LineNumber > MyLines.Count - 1 Then
            MyErrorState = True
            Return ""
        End If

        If LineNumber < 0 Then
            MyErrorState = True
            Return ""
        End If

        Return MyLines(LineNumber)

    End Function

    ''' <summary>
    '''     This concatenates all multi-line GCA lines to a single line
    '''     to make string parsing easier later.
    ''' </summary>
    Public Sub Collapse()

        Dim lstrReturnList As New List(Of String)
        ' Skip mode starts on, so lines before the first [block] header stay one per output
        ' line. They get no remark stripping, no joining and no paren check.
        Dim lblnSkipMode As Boolean = True
        Dim lblnInQuotes As Boolean = False
        Dim lcolStringQueue As New Collection
        Dim lblnInHeader As Boolean = False
        Dim lngEndheader As Integer = -1
        Dim lstrNewLine As String

        MyErrorState = False

        ' Loop through every line in the file (array)
        If MyLines.Count = 0 Then Exit Sub
        ' Walks the raw lines with lngEndheader as the index of the last line used. It starts
        ' at -1 and each pass of the inner Do takes at least one line, so every raw line is
        ' used once and several lines can fold into one output line.
        While lngEndheader < MyLines.Count - 1

            ' Start a fresh line.
            lstrNewLine = ""

            Do
                ' Increment the end valiable
                lngEndheader = lngEndheader + 1

                ' Grab the new line data.
                Dim lstrNewData As String = MyLines(lngEndheader)

                ' Strip off any white spaces from the ends of the new information.
                lstrNewData = Trim(modHelperFunctions.RemoveNonSpaceWhites(lstrNewData))

                ' Concatenate the data.
                lstrNewLine = lstrNewLine & lstrNewData

                If Not lblnSkipMode Then

                    If Left(lstrNewLine, 1) = "*" Then
                    End If

                    ' Clean-up the newinfo line by getting rid of
                    ' the remarks, which start with //. However,
                    ' if the comment line does not succeed directly
                    ' after the end-quote, then don't remove that
                    ' part of the line.
                    If InStr(lstrNewLine, "//") Then
                        Dim lngStartRemark As Integer = InStr(lstrNewLine, "//")

                        ' A "//" counts as a remark only when a space comes just before it, so
                        ' a line starting with "//" or text like "a//b" is kept whole. For
                        ' "cost 5 // note" the remark starts at 8, the line is cut to "cost 5
                        ' " and the Trim below removes the space.
                        If (Not lngStartRemark = 1) And (lngStartRemark > 1) Then
                            If Mid(lstrNewLine, lngStartRemark - 1, 1) = " " Then
                                lstrNewLine = Left(lstrNewLine, lngStartRemark - 1)
                            End If
                        End If
                    End If

                End If

                ' Strip off any white spaces from the ends of the new information.
                lstrNewLine = Trim(lstrNewLine)

                ' In skip mode each raw line is its own output line, and any continuation mark
                ' at its end is left in place.
                If lblnSkipMode Then Exit Do

                ' Does the line continue onto the next one?
                If lstrNewLine.EndsWith("_") Then

                    ' Remove the last underscore.
                    lstrNewLine = Left(lstrNewLine, Len(lstrNewLine) - 1)

                ElseIf lstrNewLine.EndsWith(",") Then

                    ' Add a space at the end of the comma.
                    lstrNewLine = lstrNewLine & " "

                ElseIf lstrNewLine.EndsWith("|") Then


                Else

                    ' No continuation, so the line is complete.
                    Exit Do

                End If

            Loop While lngEndheader < MyLines.Count - 1
            ' The line is collapsed.

            ' Now, check to see if we're in the Author section of the file. It needs special
            ' treatment if so.
            If lstrNewLine.StartsWith("[") Then
                ' This drops the first and last characters, so "[Author]" becomes "AUTHOR".
                ' The mode is set after the header line itself has been built, so it applies
                ' from the next line on.
                Dim lstrPrivBlockSearch As String = UCase(Mid(lstrNewLine, 2, Len(lstrNewLine) - 2))
                If lstrPrivBlockSearch = "AUTHOR" Then
                    lblnSkipMode = True
                Else
                    lblnSkipMode = False
                End If
            End If

            ' Blank lines skip the check but are still saved to the output.
            If Not lstrNewLine = "" And Not lblnSkipMode Then
                ' Parens are counted on the whole joined line, so brackets split across
                ' continued lines balance out. The warning shows only when the engine is
                ' verbose, and the line is kept either way.
                If modTools.InCount(lstrNewLine, ")") <> modTools.InCount(lstrNewLine, "(") AndAlso EngineConfig.CurrentlyVerbose Then
                    ' Verbose warning. Throw out a warning if we're reading verbose, dropping the
                    ' notice otherwise.
                    Dim lstrNotice As String
                    lstrNotice = My.Resources.library_loadBook_MismatchedParens
                    lstrNotice = "Line: {0}\n\indentWarning: Mismatched parens:\n\indentThere are {1} '(' and {2} ')'."
                    lstrNotice = modHelperFunctions.FormatString(lstrNotice, lstrNewLine, modTools.InCount(lstrNewLine, "("), modTools.InCount(lstrNewLine, ")"))
                    modUIAssistance.WorkPrintAndNotify(lstrNotice, Priority.Red)
                    modUIAssistance.Notify(Indent(1) & "Line # " & CStr(EngineConfig.ReadingLineNumber), Priority.Blue)
                End If
            End If

            ' Save the data.
            lstrReturnList.Add(lstrNewLine)
        End While
        ' End of loop

        ' Set the new lines.
        MyLines = lstrReturnList
    End Sub

#End Region

End Class
