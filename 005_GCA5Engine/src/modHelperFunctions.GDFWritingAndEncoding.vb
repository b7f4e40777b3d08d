Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Security.Cryptography


Partial Public Module modHelperFunctions

  ''' <summary>
  ''' Write one or more traits to GDF file
  ''' </summary>
  ''' <param name="TargetFile">The full path and name of the source/destination file</param>
  ''' <param name="SaveItems">The traits to save, in a Visual Basic Collection object</param>
  Public Sub WriteTraitsToGDF(ByVal TargetFile As String, ByVal SaveItems As Collection)

    ' Declaration and instantiation
    Dim GDFFileReader As New FileReader
    Dim GDFFileWriter As New FileWriter
    Dim ListCounter As Integer
    Dim ListsProcessed() As Boolean
    Dim TmpTraits As SortedTraitCollection
    Dim ListToUse As Integer
    Dim SecurityCheck As Boolean
    Dim TraitsByTraitType As TraitsByTypeCollection
    Dim TmpString As String
    Dim ListHeaders() As String
    Dim FileExceptionError As System.Exception
    Dim ListAIsIn As String
    Dim CurrentTraitProcessing As GCATrait
    Dim UserTrait As GCATrait
    Dim SaveTraitLine As String

    ' Make sure we can access the file
    If Not FileExists(TargetFile) Then
      Try
        GDFFileWriter.FileOpen(TargetFile, FileWriter.WriteMode.Overwrite)
      Catch FileExceptionError
        Notify("There was a problem accessing the destination file (" & _
               TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
               "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
               "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace, _
               Priority.Red)

        MsgBox("There was a problem accessing the destination file (" & _
               TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
               "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
               "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace)
        GDFFileWriter.FileClose()
        Exit Sub
      End Try
      ' A new file gets the header block first, so the merge below has content to read, and all
      ' lists are appended after it.
      GDFFileWriter.WriteLine(ReturnDataFileHeaderBlock())
      GDFFileWriter.FileClose()
    End If

    ' The reader must be opened before the writer below overwrites the same path, because the
    ' merge copies the old content into the new file line by line.
    Try
      GDFFileReader.FileOpen(TargetFile)
    Catch FileExceptionError
      Notify("There was a problem accessing the destination file (" & _
             TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
             "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
             "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace, _
             Priority.Red)

      MsgBox("There was a problem accessing the destination file (" & _
             TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
             "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
             "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace)
      Exit Sub
    End Try


    Try
      GDFFileWriter.FileOpen(TargetFile, FileWriter.WriteMode.Overwrite)
    Catch FileExceptionError
      Notify("There was a problem accessing the destination file (" & _
             TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
             "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
             "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace, _
             Priority.Red)

      MsgBox("There was a problem accessing the destination file (" & _
             TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
             "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
             "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace)
      Exit Sub
    End Try

    ' GDFFileReader and GDFFileWriter should now be connected to a blank file, ready for input.

    ' Figure out which trait lists we're going to need to process

    ReDim ListsProcessed(12)
    ReDim ListHeaders(12)
    SecurityCheck = False

    ' Sort the traits into lists by their ItemType value
    TraitsByTraitType = New TraitsByTypeCollection

    For ListCounter = 1 To 12
      TmpTraits = New SortedTraitCollection
      TraitsByTraitType.Add(TmpTraits, "k" & ListCounter)
      ListsProcessed(ListCounter) = False
      ' Index 0 of both arrays stays unused. A file header matches only when the whole line equals
      ' this text, ignoring case, so any trailing text on a header line prevents a match.
      ListHeaders(ListCounter) = String.Format("[{0}]", ReturnListNameNew(ListCounter).ToLower)

    Next ListCounter

    For Each CurrentTraitProcessing In SaveItems

      ' ItemType picks the bucket directly. Only buckets 1 to 12 are created, so no other value
      ' can be stored.
      ListCounter = CurrentTraitProcessing.ItemType
      TraitsByTraitType(ListCounter).Add(CurrentTraitProcessing)

    Next CurrentTraitProcessing

    ListAIsIn = ""
    SaveTraitLine = ""

    ' Process each line from the current GDF file

    Do While Not GDFFileReader.FileEOF

      TmpString = GDFFileReader.FileNextLine

      ' Ignore multiple blank lines in a row
      If TmpString = "" AndAlso SecurityCheck Then Continue Do
      ' Runs of blank lines are cut to one. This applies only to lines read here, not to those
      ' copied by the inner loop.
      GDFFileWriter.WriteLine(TmpString)
      If TmpString = "" Then
        SecurityCheck = True
        Continue Do
      Else
        SecurityCheck = False
      End If

      ' See if we've encountered a new list
      If TmpString.StartsWith("[") Then
        ' Every bracketed line changes the current list. Lists other than the twelve pass through
        ' unchanged.
        ListAIsIn = TmpString.ToLower
        SaveTraitLine = ""
      End If

      ' See if we are writing one of the user traits here
      If ListHeaders.Contains(ListAIsIn) Then

        ' Which list are we in?
        ListToUse = Array.IndexOf(ListHeaders, ListAIsIn)

        ' If this list has not been processed, then process it
        If Not ListsProcessed(ListToUse) Then

          ' Find the end of the current list and insert our user traits before the end
          Do While Not GDFFileReader.FileEOF
            TmpString = GDFFileReader.FileNextLine

            ' If another list comes up
            If TmpString.StartsWith("[") Then

              ' Next list. If this list has not already been processed, then process it
              If Not ListsProcessed(ListToUse) Then

                ' Mark it as processed
                ListsProcessed(ListToUse) = True

                ' Process it
                TmpTraits = TraitsByTraitType(ListToUse)
                ' See if we have items in our current list. If so, write them

                If TmpTraits.Count() > 0 Then
                  ' No <User Items> line was found before the next list header. The block is
                  ' inserted just above that header, after the list's existing entries.
                  GDFFileWriter.WriteLine("<User Items>")
                  For Each UserTrait In TmpTraits
                    ' Write the current trait to a file
                    GDFFileWriter.WriteLine(ReturnGDFTraitTagString(UserTrait))
                  Next
                End If
              End If

              ' Set up the next loop
              ListAIsIn = TmpString.ToLower
              SaveTraitLine = ""

              ' Write it back out, then continue processing

              GDFFileWriter.WriteLine(TmpString)
              ' The header was already written here. If it opens one of the twelve lists that is
              ' still unprocessed, that list's lines are read on here; otherwise the outer loop
              ' resumes on the line after it with ListAIsIn already set.
              ListToUse = Array.IndexOf(ListHeaders, ListAIsIn)
              If ListToUse < 1 OrElse ListsProcessed(ListToUse) Then Exit Do
            Else

              ' If we're not at the end of the current list yet, then look for the less than sign
              ' If we see the less than sign, then see if we have a user traits heading
              If TmpString.StartsWith("<") Then SaveTraitLine = TmpString.ToLower

              ' Write what we have to the file
              GDFFileWriter.WriteLine(TmpString)

              ' If we've just written the user traits heading, then write the user traits
              If SaveTraitLine.ToLower = "<user items>" Then

                ' Mark the list as having been processed
                ListsProcessed(ListToUse) = True

                ' Write the user traits
                TmpTraits = TraitsByTraitType(ListToUse)

                ' User traits go right after the existing <User Items> line, ahead of the older
                ' entries, which the outer loop then copies on. The list counts as processed even
                ' when there is nothing to write, so no second block is added later.
                If TmpTraits.Count() <= 0 Then
                  ' No user traits to write, so continue
                  Exit Do
                End If
                For Each UserTrait In TmpTraits
                  ' Write the current trait to a file
                  GDFFileWriter.WriteLine(ReturnGDFTraitTagString(UserTrait))
                Next

                ' Jump out of the loop
                Exit Do
              End If
            End If
          Loop

        End If

      End If

    Loop

    ' Process any trait lists that are unprocessed

    For ListToUse = 1 To 12

      ' A list still unprocessed here either never appeared in the file or ran to end of file
      ' without a <User Items> line. In both cases its traits go into a new section at the end,
      ' under an upper-cased header.
      If Not ListsProcessed(ListToUse) Then

        TmpTraits = TraitsByTraitType(ListToUse)

        ' If there are user traits to write, write them.
        If TmpTraits.Count > 0 Then

          ' We need to add a new list with our user traits
          ' Move down a row
          GDFFileWriter.WriteLine("")
          GDFFileWriter.WriteLine(ListHeaders(ListToUse).ToUpper)
          GDFFileWriter.WriteLine("<User Items>")
          For Each UserTrait In TmpTraits
            ' Write the current trait to a file
            GDFFileWriter.WriteLine(ReturnGDFTraitTagString(UserTrait))
          Next
        End If
      End If
    Next ListToUse

    GDFFileWriter.FileClose()
    GDFFileReader.FileClose()

  End Sub

  ''' <summary>
  ''' Write one or more modifiers to GDF file
  ''' </summary>
  ''' <param name="TargetFile">The full path and name of the source/destination file</param>
  ''' <param name="SaveItems">The modifiers to save, in a Visual Basic Collection object</param>
  Public Sub WriteModifiersToGDF(ByVal TargetFile As String, ByVal SaveItems As Collection)

    ' Declaration and instantiation
    Dim GroupHeaders As StringCollection       ' Holds Modifier Group Name for matching in output file (e.g. "<Armor Frequency")
    Dim CurrentModifier As GCAModifier         ' Holds the current modifier in a For..Next loop
    Dim OldModifierArea, OldModifierArea2 As String
    Dim GDFFileReader As New FileReader
    Dim GDFFileWriter As New FileWriter
    Dim GroupHeaders2 As StringCollection      ' Holds version of GroupHeaders for writing to output file if necessary
    Dim ModifierGroupsProcessed As Boolean
    Dim SecurityCheck As Boolean
    Dim TmpString As String
    Dim ModifierGroupName As String
    Dim GroupsAlreadyWritten As Collection
    Dim ModifierListHeader As String
    Dim FileExceptionError As System.Exception

    ' Make sure we can access the file
    If Not FileExists(TargetFile) Then

      Try
        GDFFileWriter.FileOpen(TargetFile, FileWriter.WriteMode.Overwrite)

      Catch FileExceptionError

        Notify("There was a problem accessing the destination file (" & _
               TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
               "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
               "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace, _
               Priority.Red)

        MsgBox("There was a problem accessing the destination file (" & _
               TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
               "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
               "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace)
        GDFFileWriter.FileClose()

        Exit Sub
      End Try
      GDFFileWriter.WriteLine(ReturnDataFileHeaderBlock())
      GDFFileWriter.FileClose()
    End If

    Try
      GDFFileReader.FileOpen(TargetFile)

    Catch FileExceptionError

      Notify("There was a problem accessing the destination file (" & _
             TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
             "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
             "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace, _
             Priority.Red)

      MsgBox("There was a problem accessing the destination file (" & _
             TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
             "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
             "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace)
      Exit Sub
    End Try

    Try
      GDFFileWriter.FileOpen(TargetFile, FileWriter.WriteMode.Overwrite)

    Catch FileExceptionError

      Notify("There was a problem accessing the destination file (" & _
             TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
             "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
             "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace, _
             Priority.Red)

      MsgBox("There was a problem accessing the destination file (" & _
             TargetFile & "). Your data was not saved." & vbNewLine & vbNewLine & _
             "Error: " & Err.Number & ": " & FileExceptionError.Message & vbNewLine & _
             "Stack Trace: " & vbNewLine & FileExceptionError.StackTrace)
      Exit Sub
    End Try


    ' GDFFileReader and GDFFileWriter should now be connected to a blank file, ready for input.

    ' First, scan the GDF file to see if we already have a modifiers section
    ModifierGroupsProcessed = False
    ModifierListHeader = "[modifiers]"
    SecurityCheck = False

    GroupHeaders = New StringCollection
    GroupHeaders2 = New StringCollection
    GroupsAlreadyWritten = New Collection

    For Each CurrentModifier In SaveItems
      If GroupHeaders.Contains("<" & CurrentModifier.Group.ToLower & ">") Then
        ' Do nothing
      Else
        ' Both collections are keyed in lower case, so lookups ignore case. The header text
        ' written out keeps the spelling of the first modifier seen in that group.
        GroupHeaders.Add(CurrentModifier.Group, "<" & CurrentModifier.Group.ToLower & ">")
        GroupHeaders2.Add("<" & CurrentModifier.Group & ">", CurrentModifier.Group.ToLower)
      End If
    Next CurrentModifier

    OldModifierArea = ""
    OldModifierArea2 = ""

    Do While Not GDFFileReader.FileEOF

      TmpString = GDFFileReader.FileNextLine

      ' Ignore multiple blank lines in a row
      If TmpString = "" AndAlso SecurityCheck Then Continue Do

      If TmpString = "" Then
        ' Save the line to the GDF file
        SecurityCheck = True
        GDFFileWriter.WriteLine(TmpString)
      Else
        SecurityCheck = False
        ' See if we've encountered a new list
        If TmpString.StartsWith("[") Then
          OldModifierArea = TmpString.ToLower
          OldModifierArea2 = ""

          ' The [modifiers] section has just ended, so any saved group not yet seen in it is
          ' appended here, before the new header is written.
          If ModifierGroupsProcessed Then

            ' Write out any untouched modifiers
            For Each ModifierGroupName In GroupHeaders
              If GroupsAlreadyWritten.Contains(ModifierGroupName.ToLower) Then
                ' Do nothing
              Else
                ' Write out the modifier
                GDFFileWriter.WriteLine(GroupHeaders2.Item(ModifierGroupName.ToLower))

                ' Write out the data
                For Each CurrentModifier In SaveItems
                  ' Entries for a group are written in SaveItems order, and group names are
                  ' compared without case.
                  If CurrentModifier.Group.ToLower = ModifierGroupName.ToLower Then
                    GDFFileWriter.WriteLine(ReturnGDFModifierTagString(CurrentModifier))
                  End If
                Next CurrentModifier

                GroupsAlreadyWritten.Add(ModifierGroupName, ModifierGroupName.ToLower)
                GDFFileWriter.WriteLine("")

              End If
            Next ModifierGroupName

          End If

          ' This stays True while the current section is [modifiers]. The header is lower-cased
          ' before comparing, so any casing counts.
          If OldModifierArea = ModifierListHeader Then
            ModifierGroupsProcessed = True
          Else
            ModifierGroupsProcessed = False
          End If

          ' Save the new line to the GDF file
          GDFFileWriter.WriteLine(TmpString)
        Else

          ' See if we've encountered a modifier category
          If TmpString.StartsWith("<") Then

            OldModifierArea2 = TmpString.ToLower

            ' Save the line to the GDF file
            GDFFileWriter.WriteLine(TmpString)

            ' Write the modifier
            If ModifierGroupsProcessed Then

              ' A group line matching a saved group gets the new modifiers directly after it,
              ' ahead of existing entries. Each group is written only once, even if its line
              ' appears again.
              If GroupHeaders.Contains(OldModifierArea2) Then
                ModifierGroupName = GroupHeaders.Item(OldModifierArea2)

                If GroupsAlreadyWritten.Contains(ModifierGroupName.ToLower) Then
                Else
                  ' Write the modifier
                  For Each CurrentModifier In SaveItems
                    If CurrentModifier.Group.ToLower = ModifierGroupName.ToLower Then
                      GDFFileWriter.WriteLine(ReturnGDFModifierTagString(CurrentModifier))
                    End If
                  Next CurrentModifier

                  ' Add the modifiers name to GroupsAlreadyWritten so we know we've written it
                  GroupsAlreadyWritten.Add(ModifierGroupName, ModifierGroupName.ToLower)
                End If
              End If
            End If

          Else
            ' We don't have a blank line, a new list, or a new modifier. So
            ' write the current line
            GDFFileWriter.WriteLine(TmpString)
          End If
        End If
      End If
    Loop


    ' Write out any untouched modifiers
    For Each ModifierGroupName In GroupHeaders
      If GroupsAlreadyWritten.Contains(ModifierGroupName.ToLower) Then
        ' Do nothing
      Else
        ' If we need to write the modifiers heading, do so now
        If ModifierGroupsProcessed Then
        Else
          ' This is reached only when the file did not end inside [modifiers]. The section header
          ' is then written once, and all remaining groups follow it. If the file did end inside
          ' [modifiers], the groups are appended to that section.
          GDFFileWriter.WriteLine(ModifierListHeader.ToUpper)
          ModifierGroupsProcessed = True
        End If

        ' Write out the modifier
        GDFFileWriter.WriteLine(GroupHeaders2.Item(ModifierGroupName.ToLower))

        ' Write out the data
        For Each CurrentModifier In SaveItems
          If CurrentModifier.Group.ToLower = ModifierGroupName.ToLower Then
            GDFFileWriter.WriteLine(ReturnGDFModifierTagString(CurrentModifier))
          End If
        Next CurrentModifier

        GDFFileWriter.WriteLine("")

      End If
    Next ModifierGroupName

    GDFFileWriter.FileClose()
    GDFFileReader.FileClose()

  End Sub

  ''' <summary>
  ''' Select one or more traits out of a character's traits collection.
  ''' </summary>
  ''' <param name="FromCharacter">The character with the traits to select from</param>
  ''' <param name="Criteria">The list of criteria to use to select these traits. This is a comma-delimited list of tagname, IS | ISNOT | INCLUDES | EXCLUDES | LISTINCLUDES | LISTEXCLUDES, tagvalue</param>
  Public Function SelectedCharacterTraitsByCriteria(ByVal FromCharacter As GCACharacter, ByVal Criteria As String) As Collection

    'parameters (tagname, [not]is | includes | excludes | listincludes | listexcludes, tagvalue)
    Dim CriteriaList() As String
    Dim CompHeader As String
    Dim tempTrait As GCATrait
    Dim ListCounter As Integer
    Dim TraitArray As SortedTraitCollection
    Dim ListToUse As Integer
    Dim ContinueProcessing As Boolean
    Dim ResultCol As Collection
    Dim ListName As String

    ' Set when only a list type is given
    Dim AnyList As Boolean = False

    ' Declaration and instantiation
    ResultCol = New Collection
    ReDim CriteriaList(0)
    CriteriaList = modTools.ParseArray(Criteria, ",", ParserMatch.BracesParensQuotes)

    Dim TagHeader, TmpString, TagValue As String

    For ListCounter = 1 To UBound(CriteriaList)
      modTools.RemoveQuotes(CriteriaList(ListCounter), MatchContainers.BracesParensQuotes)
      modTools.RemoveBraces(CriteriaList(ListCounter), MatchContainers.BracesParensQuotes)
      ' Lower-casing the whole criterion also lowers the tag value, and the tag text is lowered
      ' before comparing, so every test ignores case. Commas inside braces, parentheses or quotes
      ' do not split criteria.
      ListName = CriteriaList(ListCounter).Trim.ToLower

      ' An empty criterion selects every visible trait of every type.
      If ListName = "" Then
        ' Get list
        TraitArray = FromCharacter.Items

        For Each tempTrait In TraitArray

          ' Skip traits that are hidden or locked
          If tempTrait.TagItem("hide") = "" Then
            If tempTrait.TagItem("locked") = "" Then
              If ResultCol.Contains(tempTrait.CollectionKey) Then
                ' do nothing
              Else
                ResultCol.Add(tempTrait, tempTrait.CollectionKey)
              End If
            End If
          End If
        Next tempTrait

        Continue For
      End If

      'create list for checking comparison against
      Dim structureList() As String
      ReDim structureList(0)
      ' Each criterion is split on spaces. One word names a list; five words give "<list> where
      ' <tag> <op> <value>". The second word is never checked.
      structureList = modTools.ParseArray(ListName, " ", ParserMatch.BracesParensQuotes)
      ' Get the type of list we're processing
      ListToUse = 0
      TagHeader = ""
      CompHeader = ""
      TagValue = ""
      AnyList = False

      Select Case UBound(structureList)
        Case 1
          AnyList = True
          TmpString = structureList(1)
          modTools.RemoveQuotes(TmpString)
          modTools.RemoveBraces(TmpString)
          ListToUse = GetListToUseFromName(TmpString)

        Case 5
          TmpString = structureList(1)
          modTools.RemoveQuotes(TmpString)
          modTools.RemoveBraces(TmpString)
          ListToUse = GetListToUseFromName(TmpString)

          TagHeader = structureList(3)
          modTools.RemoveQuotes(TagHeader)
          modTools.RemoveBraces(TagHeader)

          CompHeader = structureList(4)
          TagValue = structureList(5)
          modTools.RemoveQuotes(TagValue)
          modTools.RemoveBraces(TagValue)

        Case 2, 4
          Notify("targetlistincludes() should be in this format: <Type> where <tag> [ is | isnot | includes | excludes | listincludes | listexcludes ] <tagvalue> ", _
                 Priority.Blue)
          Notify("This targetlistincludes() was improperly defined, and could not be used: " & Criteria, _
                 Priority.Red)
          ' A malformed criterion stops all processing. Traits matched by earlier criteria are
          ' still returned.
          Return ResultCol

        Case Else
          Notify("targetlistincludes() should be in this format: <Type> where <tag> [ is | isnot | includes | excludes | listincludes | listexcludes ] <tagvalue> ", _
                 Priority.Blue)
          Notify("This targetlistincludes() was improperly defined, and could not be used: " & Criteria, _
                 Priority.Red)
          Return ResultCol
      End Select

      ' Get list. If we have an invalid type, default to "all traits"
      If ListToUse <= 0 OrElse ListToUse > 12 Then
        TraitArray = FromCharacter.Items
      Else
        TraitArray = FromCharacter.ItemsByType(ListToUse)
      End If

      ' If only a list type was given, take every visible trait in it
      If AnyList Then
        For Each tempTrait In TraitArray

          ' Skip traits that are hidden or locked
          If tempTrait.TagItem("hide") = "" Then
            If tempTrait.TagItem("locked") = "" Then
              If ResultCol.Contains(tempTrait.CollectionKey) Then
                ' do nothing
              Else
                ResultCol.Add(tempTrait, tempTrait.CollectionKey)
              End If
            End If
          End If
        Next tempTrait

      Else
        For Each tempTrait In TraitArray
          ContinueProcessing = False

          ' Skip traits that are hidden or locked
          If tempTrait.TagItem("hide") = "" Then
            If tempTrait.TagItem("locked") = "" Then

              TmpString = tempTrait.TagItem(TagHeader).ToLower

              ' An unknown operator matches nothing. InStr returns 1 when TagValue is empty, so in
              ' that case "includes" matches every trait and "excludes" matches none.
              Select Case CompHeader
                Case "is"
                  If TmpString = TagValue Then ContinueProcessing = True
                Case "isnot"
                  If Not TmpString = TagValue Then ContinueProcessing = True
                Case "includes"
                  If InStr(1, TmpString, TagValue) > 0 Then ContinueProcessing = True
                Case "excludes"
                  If InStr(1, TmpString, TagValue) = 0 Then ContinueProcessing = True
                Case "listincludes"
                  If modTools.InCat(TagValue, TmpString) Then ContinueProcessing = True
                Case "listexcludes"
                  If Not modTools.InCat(TagValue, TmpString) Then ContinueProcessing = True

              End Select
            End If
          End If

          If ContinueProcessing Then
            If ResultCol.Contains(tempTrait.CollectionKey) Then
              ' do nothing
            Else
              ' Results are keyed by CollectionKey, so a trait matched by several criteria is kept
              ' only once, at its first position. Criteria therefore combine as an OR.
              ResultCol.Add(tempTrait, tempTrait.CollectionKey)
            End If
          End If
        Next tempTrait
      End If

    Next ListCounter

    Return ResultCol

  End Function


  ''' <summary>
  ''' Take the contents of an image and convert it to a Base64 string
  ''' </summary>
  ''' <param name="SourceImage">The image to serialize/convert</param>
  ''' <returns>Serialized bitmap (Base64 String)</returns>
  Public Function BitmapToBase64String(ByVal SourceImage As Image) As String

    Dim ImageBytes() As Byte
    Dim ImageStream As New MemoryStream
    Dim ImageString As String = ""
    ' PNG is lossless, so pixel data survives the round trip.
    SourceImage.Save(ImageStream, System.Drawing.Imaging.ImageFormat.Png)

    ' Convert image stream to byte array
    ImageBytes = ImageStream.ToArray()
    ImageStream.Dispose()

    ' Convert the byte array into a string, using Base64 encoding
    ImageString = Convert.ToBase64String(ImageBytes, Base64FormattingOptions.InsertLineBreaks)

    Return ImageString

  End Function

  ''' <summary>
  ''' Take the contents of a Base64 string (source) and return an image object.
  ''' </summary>
  ''' <param name="Source">A Base64 string to convert back to a bitmap</param>
  ''' <returns>A bitmap created from the Base64 array</returns>
  Public Function Base64StringToBitmap(ByVal Source As String) As Bitmap

    Dim ImageBytes() As Byte
    Dim convBMP As Bitmap
    Dim ImageStream As New MemoryStream

    ' FromBase64String throws FormatException when the input is not valid Base64.
    ImageBytes = Convert.FromBase64String(Source)
    ImageStream = New MemoryStream(ImageBytes)

    ' Build the bitmap
    convBMP = New System.Drawing.Bitmap(ImageStream)

    ' The stream is left open: the bitmap reads from it for as long as the bitmap lives.

    ' Return results
    Return convBMP

  End Function

  ''' <summary>
  ''' Take the contents of an image and convert it to a compressed Base64 string
  ''' </summary>
  ''' <param name="SourceImage">The image to serialize/convert</param>
  ''' <returns>Serialized, compressed bitmap (Base64 String)</returns>
  ''' <remarks>Compressed Base64 string can be converted back to an image using Base64StringCompressedToBitmap.</remarks>
  Public Function BitmapToBase64StringCompressed(ByVal SourceImage As Image) As String

    Dim ImageBytes() As Byte
    Dim ImageStream As New MemoryStream
    Dim ImageString As String = ""
    SourceImage.Save(ImageStream, System.Drawing.Imaging.ImageFormat.Png)

    ' Convert image stream to byte array
    ImageBytes = ImageStream.ToArray()
    ImageStream.Dispose()

    ' Compress the byte array
    ImageBytes = Compress(ImageBytes)

    ' Convert the byte array into a string, using Base64 encoding
    ImageString = Convert.ToBase64String(ImageBytes, Base64FormattingOptions.InsertLineBreaks)

    Return ImageString

  End Function

  ''' <summary>
  ''' Take the contents of a compressed Base64 string (source) and return an image object.
  ''' </summary>
  ''' <param name="Source">Source string</param>
  ''' <returns>A standard bitmap</returns>
  Public Function Base64StringCompressedToBitmap(ByVal Source As String) As Bitmap

    Dim ImageBytes() As Byte
    Dim convBMP As Bitmap
    Dim ImageStream As New MemoryStream

    ImageBytes = Convert.FromBase64String(Source)

    ' Uncompress the byte array
    ImageBytes = Decompress(ImageBytes)
    ImageStream = New MemoryStream(ImageBytes)

    ' Build the bitmap
    convBMP = New System.Drawing.Bitmap(ImageStream)

    ' The stream is left open: the bitmap reads from it for as long as the bitmap lives.

    ' Return results

    Return convBMP

  End Function

  ''' <summary>
  ''' Compress a byte array
  ''' </summary>
  ''' <param name="UncompressedByteArray">The uncompressed bytes</param>
  ''' <returns>A byte array representing the compressed data</returns>
  Public Function Compress(ByVal UncompressedByteArray() As Byte) As Byte()

    Using ms As New System.IO.MemoryStream(UncompressedByteArray)
      Using oms As New System.IO.MemoryStream
        ' This is raw Deflate data with no GZip header, so only Decompress reads it back.
        Using gzs As New System.IO.Compression.DeflateStream(oms, System.IO.Compression.CompressionMode.Compress)

          ' The result is taken only after the deflate stream is closed, because closing flushes
          ' the last compressed block. ToArray still works on the closed memory stream.
          ms.CopyTo(gzs)

        End Using
        Return oms.ToArray
      End Using
    End Using

  End Function

  ''' <summary>
  ''' Decompress a byte array
  ''' </summary>
  ''' <param name="CompressedByteArray">The compressed bytes to decompress</param>
  ''' <returns>A byte array representing the uncompressed data</returns>
  Public Function Decompress(ByVal CompressedByteArray() As Byte) As Byte()

    Using ms As New System.IO.MemoryStream(CompressedByteArray)
      Using oms As New System.IO.MemoryStream
        Using gzs As New System.IO.Compression.DeflateStream(ms, System.IO.Compression.CompressionMode.Decompress)

          gzs.CopyTo(oms)

        End Using

        Return oms.ToArray
      End Using
    End Using

  End Function

  ''' <summary>
  ''' Take a string of characters and return it in a Base64 form
  ''' </summary>
  ''' <param name="Source">The string to convert to Base64 encoding</param>
  ''' <returns>A base64 representation of the string</returns>
  Public Function StringToBase64(ByVal Source As String) As String

    Dim StringBytes() As Byte
    ' Encoding.Unicode is UTF-16 little-endian, two bytes per character. "A" becomes bytes 41 00,
    ' which encodes as "QQA=". Base64ToString must decode with the same encoding.
    StringBytes = System.Text.Encoding.Unicode.GetBytes(Source)

    ' Convert the byte array into a string, using Base64 encoding
    StringToBase64 = Convert.ToBase64String(StringBytes, Base64FormattingOptions.InsertLineBreaks)

  End Function

  ''' <summary>
  ''' Take a Base64 string and give it back in a human readable form
  ''' </summary>
  ''' <param name="Base64Source">The string to convert</param>
  ''' <returns>A string</returns>
  Public Function Base64ToString(ByVal Base64Source As String) As String

    Dim DecodedBytes() As Byte
    DecodedBytes = System.Convert.FromBase64String(Base64Source)

    ' Convert the decoded bytes back into a string
    Base64ToString = System.Text.Encoding.Unicode.GetString(DecodedBytes)

  End Function

  ''' <summary>
  ''' This takes a number and displays it to the user, giving it appropriate units as necessary
  ''' 1E+07 and above = value in M
  ''' </summary>
  ''' <param name="Value">The number to display</param>
  ''' <returns>The formatted number</returns>
  Public Function ToStringMegaValue(ByVal Value As Double) As String

    Dim betweenFactor As Double
    Dim postNumberString As String
    Dim output As String = ""

    postNumberString = ""
    betweenFactor = 1000000
    output = Value.ToString()

    ' Double.ToString switches to E notation for very large or very small values. For example,
    ' 1.2345678901E+20 becomes "1.23457E+20", with the mantissa rounded to 5 decimals and no M
    ' suffix. 0.00001 ("1E-05") takes this path too.
    If InStr(output, "E") > 0 Then
      ' We have something like 500E+06
      Dim vals() As String = modTools.ParseArray(output, "E")
      Dim useVal As String = vals(1)
      Dim useExp As String = vals(2)
      Value = Math.Round(CDbl(useVal), 5)

      output = Value.ToString & "E" & useExp
      Return output

    End If

    ' The threshold is 10,000,000 and is exclusive. 10,000,000 gives "10,000,000", while
    ' 12,345,678 gives "12.35M". Negative values never get the M suffix.
    If Value > betweenFactor * 10 Then
      postNumberString &= "M"
      Value = Value / betweenFactor
      output = Format(Value, "#,##0.##") & postNumberString
    Else
      ' The format keeps at most two decimals, so 1234.567 gives "1,234.57".
      output = Format(Value, "#,##0.##")
    End If

    Return output

  End Function

  ''' <summary>
  ''' This encrypts a string for the current user
  ''' </summary>
  ''' <param name="ClearString">The text to encrypt</param>
  ''' <param name="OptEntropy">A phrase only the program can verify</param>
  Public Function ProtectString(ByVal ClearString As String, Optional ByVal OptEntropy As String = "") As String

    Dim DataToEncrypt As Byte()
    Dim EncryptedData As Byte()
    Dim OptionalEntropy As Byte()
    ' With CurrentUser scope, only the same Windows user account can unprotect the data.
    Dim Scope As DataProtectionScope = DataProtectionScope.CurrentUser

    ' In Visual Basic, Nothing = "" is True, so a Nothing argument also throws here.
    If ClearString = "" Then
      Throw New ArgumentException("ClearString")

    End If

    ' Unprotecting must supply the same entropy bytes. An omitted phrase must therefore be
    ' replaced by this same fixed phrase on the other side.
    If OptEntropy = "" Then
      OptEntropy = "notastring"
    End If

    ' Encode the string
    DataToEncrypt = Encoding.UTF8.GetBytes(ClearString)

    ' Handle the OptEntropy
    OptionalEntropy = Encoding.UTF8.GetBytes(OptEntropy)

    ' If protection fails, the caller gets an empty string rather than an exception.
    Try
      ' Encrypt the data
      EncryptedData = ProtectedData.Protect(DataToEncrypt, OptionalEntropy, Scope)
    Catch ex As Exception
      EncryptedData = System.Text.Encoding.UTF8.GetBytes("")
    End Try

    ' The result is a single Base64 line with no inserted line breaks.
    Return Convert.ToBase64String(EncryptedData)

  End Function


End Module
