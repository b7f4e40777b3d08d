' Helper routines turn a needs list into display text, build the header block for user-saved data
' files, format trait names, and write optional XML elements. They also strip control characters,
' read character names and library book lists from character XML files, launch a PDF reader at a
' page, and escape line breaks. The needs formatter splits its input three times: by newline into
' entries, by Chr(8) into fields, and by Chr(12) into alternatives. FileWriteGCA5TagElement
' removes each key it handles, so after a series of calls the caller's dictionary holds only the
' tags not yet written. The string overload of PDFLaunch only builds a PageCodeRef and hands it to
' the PageCodeRef overload.
#Region "Imports Statements"
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Linq
Imports System.Speech.Synthesis
Imports System.Threading
Imports System.Globalization
Imports System.Security.Permissions
Imports System.Text
Imports System.IO.Compression
#End Region

Partial Public Module modHelperFunctions

#Region "Build a new style needs list"
    ''' <summary>
    ''' Each non-blank line is split on Chr(8), with field 1 used as the item key and field 2
    ''' holding the qualifier text. A qualifier containing "Taboo exists: " is passed through
    ''' unchanged. Any other qualifier is split on Chr(12), and its parts are joined as
    ''' alternatives, so parts "A" and "B" become "A", a newline, then " OR ", a tab, and "B". An
    ''' empty input returns "".
    ''' </summary>
    Function ReturnSimpleFormattedNewStyleNeedsList(Character As GCACharacter, ByVal NewStyleNeedsList As String) As String
        Dim Trait As GCATrait, NeedsListString As String, TotalString As String
        Dim ReturnString As New Collection, NeedsList As Collection
        Dim TempArray(0) As String
        Dim i As Integer, k As Integer, TransformationText As String, QualifierLevel As String
        Dim ArrayB(0) As String, ArrayC(0) As String
#Disable Warning BC42020
        TempArray = ParseArray(NewStyleNeedsList, vbNewLine)
#Enable Warning BC42020
        ' Indexes run from 1 to UBound, so element 0 of the parsed array is never read, and the
        ' same holds for the inner loops.
        For i = 1 To UBound(TempArray)
            If TempArray(i).Trim <> "" Then
#Disable Warning BC42016
                ArrayC = ParseArray(TempArray(i), Chr(8))
#Enable Warning BC42016
                NeedsListString = ArrayC(1)
                QualifierLevel = ArrayC(2)
                ' Taboo lines skip the Chr(12) split entirely, so their text reaches the result
                ' exactly as stored.
                If QualifierLevel.Contains("Taboo exists: ") Then
                    Trait = Character.Items(NeedsListString)
                    NeedsList = New Collection
                    NeedsList.Add(QualifierLevel)
                    ReturnString.Add(QualifierLevel)
                Else
                    Trait = Character.Items(NeedsListString)
                    ArrayB = ParseArray(QualifierLevel, Chr(12))
                    NeedsList = New Collection
                    For k = 1 To UBound(ArrayB)
                        NeedsList.Add(ArrayB(k))
                    Next
                    TotalString = ""
                    ' The first alternative starts the string, and every later one is prefixed
                    ' with a line break, " OR " and a tab, so no separator leads the text.
                    For Each TransformationText In NeedsList
                        If TotalString = "" Then
                            TotalString = TransformationText
                        Else
                            TotalString &= vbNewLine & " OR " & vbTab & TransformationText
                        End If
                    Next
                    ReturnString.Add(TotalString)
                End If
            End If
        Next
        ' Both branches append the entry plus a newline, so every entry, including the last, ends
        ' with a line break.
        TotalString = ""
        For Each TransformationText In ReturnString
            If TotalString = "" Then
                TotalString = TransformationText & vbNewLine
            Else
                TotalString &= TransformationText & vbNewLine
            End If
        Next
        Return TotalString
    End Function
#End Region

#Region "File Writing Elements"
    ''' <summary>
    ''' The Encoding line comes first and Version second, matching the placement rule the header
    ''' itself states. The Created line uses Today.ToLongDateString, so its wording follows the
    ''' current culture.
    ''' </summary>
    Function ReturnDataFileHeaderBlock() As String
        ReturnDataFileHeaderBlock = "Encoding=UTF-8" & vbNewLine
        ReturnDataFileHeaderBlock &= "Version=3" & vbNewLine
        ReturnDataFileHeaderBlock &= "* The version information above MUST be the first line of the data file, " & vbNewLine
        ReturnDataFileHeaderBlock &= "* or the first line AFTER the 'Encoding=UTF-8' line, when that is included." & vbNewLine
        ReturnDataFileHeaderBlock &= vbNewLine
        ReturnDataFileHeaderBlock &= "Description=User created data file containing custom traits saved from within GCA." & vbNewLine
        ReturnDataFileHeaderBlock &= "Program=" & VersionLong() & vbNewLine
        ReturnDataFileHeaderBlock &= vbNewLine
        ReturnDataFileHeaderBlock &= "[AUTHOR]" & vbNewLine
        ReturnDataFileHeaderBlock &= "************************************************************************************************************************" & vbNewLine
        ReturnDataFileHeaderBlock &= "*" & vbNewLine
        ReturnDataFileHeaderBlock &= "* GURPS® Character Assistant Data File" & vbNewLine
        ReturnDataFileHeaderBlock &= "* Created: " & Today.ToLongDateString & vbNewLine
        ReturnDataFileHeaderBlock &= "* Requires GCA v5 or later!" & vbNewLine
        ReturnDataFileHeaderBlock &= "*" & vbNewLine
        ReturnDataFileHeaderBlock &= "************************************************************************************************************************" & vbNewLine
    End Function
    Function CombinedName(ByVal Name As String, ByVal NameExt As String) As String
        Return CombinedName(Name, NameExt, "")
    End Function

    ''' <summary>
    ''' Title casing uses the current thread's culture. The name and extension are trimmed, but the
    ''' prefix is only upper-cased and joined with a colon. For example, ("fast draw", "knife",
    ''' "sk") gives "SK:Fast Draw (Knife)". A whitespace-only extension adds no parentheses.
    ''' </summary>
    Function CombinedName(ByVal Name As String, ByVal NameExt As String, ByVal Prefix As String) As String
        Dim t1 As String
        Dim provider As CultureInfo
        provider = Thread.CurrentThread.CurrentCulture
        With provider.TextInfo
            t1 = .ToTitleCase(Name.Trim)
            If Prefix <> "" Then
                t1 = Prefix.ToUpper & ":" & t1
            End If
            If NameExt.Trim <> "" Then
                t1 &= " (" & .ToTitleCase(NameExt.Trim) & ")"
            End If
        End With
        Return t1
    End Function

    ''' <summary>
    ''' The Static counter keeps its value between calls for the life of the process, so the first
    ''' call returns 1 and each later call returns one more.
    ''' </summary>
    Function UniqueLong() As Long
        Static uniquenumber As Long = 0
        uniquenumber += 1
        Return uniquenumber
    End Function

    ''' <summary>
    ''' When a value is non-empty, it is written as is. When the value is empty or the key is
    ''' absent, ForceZero writes "0" and takes precedence over ForceEmpty, which writes an empty
    ''' element. With neither flag set, nothing is written.
    ''' </summary>
    Sub FileWriteGCA5TagElement(ByVal wantTag As String, ByVal SavableTags As Dictionary(Of String, String), ByVal writer As Xml.XmlWriter,
                                Optional ByVal ForceZero As Boolean = False, Optional ByVal ForceEmpty As Boolean = False)
        Dim Value As String = ""
        If SavableTags.ContainsKey(wantTag) Then
            Value = SavableTags(wantTag)
            If Value = "" Then
                If ForceZero Then
                    writer.WriteElementString(wantTag, "0")
                ElseIf ForceEmpty Then
                    writer.WriteElementString(wantTag, Value)
                End If
            Else
                writer.WriteElementString(wantTag, Value)
            End If
            ' The key is removed even when nothing was written, and the removal is visible to the
            ' caller because the dictionary object itself is shared.
            SavableTags.Remove(wantTag)
        Else
            If ForceZero Then
                writer.WriteElementString(wantTag, "0")
            ElseIf ForceEmpty Then
                writer.WriteElementString(wantTag, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Char.IsControl also matches &amp;H7F through &amp;H9F, so those characters are dropped as
    ''' well. For example, &amp;H85 formats as "0x85", which matches none of the kept cases.
    ''' </summary>
    Public Function CleanUpText(ByVal TextToClean As String) As String
        ' Strips control characters: chars range is &H0 (0) to &H1F (31) but I decided to keep 0x0a, 0x0d, 0x09
        Dim ReturnString As String = ""
        Dim sb As New System.Text.StringBuilder(256)
        Dim stringarray() As Char
        Dim line As Char
        Dim aChar As String = ""
        Try
            stringarray = TextToClean.ToCharArray

            For Each line In stringarray
                If Char.IsControl(line) Then
                    ' Convert.ToString with base 16 gives lowercase digits without padding, so a
                    ' single digit is padded to two to match the "0x0a"-style cases.
                    aChar = Convert.ToString(Convert.ToInt32(line), 16)
                    If Len(aChar) = 1 Then aChar = "0" & aChar
                    aChar = "0x" & aChar
                    Select Case aChar
                        Case "0x0a"
                            sb.Append(line)
                        Case "0x0d"
                            sb.Append(line)
                        Case "0x09"
                            sb.Append(line)
                    End Select
                Else
                    sb.Append(line)
                End If
            Next
            ' If anything throws, such as a Nothing input failing at ToCharArray, the error is
            ' reported through Notify and "" is returned.
            ReturnString = sb.ToString
        Catch ex As Exception
            Notify("CleanUpText: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        End Try
        Return ReturnString
    End Function
#End Region

#Region "Get a bunch of file names from GCD files"
    ''' <summary>
    ''' Each existing file is loaded, and the text of character/name is read in the "gca5" XML
    ''' namespace. Any load or lookup failure is silently skipped, so the result can be shorter than
    ''' filelist and its positions need not match the input order.
    ''' </summary>
    Public Function GetTempCharNamesFromXMLFiles(ByVal filelist As Collection) As Collection

        Dim temp As String
        Dim CharDoc As XElement
        Dim Entries As XElement
        Dim l As XElement
        Dim returnstring As New Collection

        'It might look like a daft way of doing things this way, but apparently it's actually faster than loading the whole thing into
        'a hierarchy object, and this way I also introduce less dependancies on output design for later revisions. So it's good.
        For Each temp In filelist
            If FileExists(temp) Then
                CharDoc = Nothing
                Try
                    CharDoc = XElement.Load(temp)
                    Entries = CharDoc.Element("{gca5}character")
                    l = Entries.Element("{gca5}name")
                    returnstring.Add(l.Value)
                Catch ex As Exception
                End Try
            End If
        Next
        Return returnstring
    End Function

    ''' <summary>
    ''' Three layouts are tried in order: namespaced character/library, un-namespaced
    ''' character/library, and a library element directly under the root. Exit Try stops at the
    ''' first layout found. If none match, an empty LibraryFilesReference is returned.
    ''' </summary>
    Public Function GetLibraryFilesFromXMLFile(ByVal file As String) As LibraryFilesReference
        Dim returnstring As New LibraryFilesReference

        'It might look like a daft way of doing things this way, but apparently it's actually faster than loading the whole thing into
        'a hierarchy object, and this way I also introduce less dependancies on output design for later revisions. So it's good.
        If FileExists(file) Then
            Dim CharDoc As XElement = Nothing
            Try
                CharDoc = XElement.Load(file)
                Dim Entries As XElement = CharDoc.Element("{gca5}character")
                If Entries IsNot Nothing Then
                    Dim Library As XElement = Entries.Element("{gca5}library")
                    ' A character element without a library or name child throws here. The Catch
                    ' block then shows and logs the error, and the object is returned with
                    ' whatever was filled in so far.
                    Dim l As XElement = Library.Element("{gca5}name")
                    returnstring.LibraryName = l.Value
                    ' Descendants collects book elements at any depth under the library, in
                    ' document order.
                    For Each book In From c In Library.Descendants("{gca5}book")
                        returnstring.LibraryFileNames.Add(book.Value)
                    Next
                    Exit Try
                End If
                Entries = CharDoc.Element("character")
                If Entries IsNot Nothing Then
                    Dim Library As XElement = Entries.Element("library")
                    Dim l As XElement = Library.Element("name")
                    returnstring.LibraryName = l.Value
                    For Each book In From c In Library.Descendants("book")
                        returnstring.LibraryFileNames.Add(book.Value)
                    Next
                    Exit Try
                End If
                ' This third layout has no namespace and expects library as a direct child of the
                ' root element.
                Dim libI As XElement = CharDoc.Element("library")
                If libI IsNot Nothing Then
                    Dim l As XElement = libI.Element("name")
                    returnstring.LibraryName = l.Value
                    For Each book In From c In libI.Descendants("book")
                        returnstring.LibraryFileNames.Add(book.Value)
                    Next
                End If
            Catch ex As Exception
                MsgBox("modHelperFunctions.GetLibraryFilesFromXMLFile: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
                Notify("modHelperFunctions.GetLibraryFilesFromXMLFile: " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
            End Try
        End If
        Return returnstring
    End Function

    ''' <summary>
    ''' This function simply launches a PDF or the appropriate page of a PDF.
    ''' </summary>
    ''' <param name="PageCode">Book and page code to look up</param>
    Public Sub PDFLaunch(ByVal PageCode As String)
        Dim r As New PageCodeRef
        r.SetBookAndPage(PageCode)
        PDFLaunch(r)
    End Sub

    ''' <summary>
    ''' This function simply launches a PDF or the appropriate page of a PDF.
    ''' </summary>
    ''' <param name="PageRef">PageCodeRef instance or subclass thereof</param>
    Public Sub PDFLaunch(ByVal PageRef As PageCodeRef)

        Dim PDFfile As String = ""
        Dim PageNumber As Integer = 0
        Dim PDFBin As String
        Dim PDFEXE As String
        Dim PDFArgs As String

        PDFBin = EngineConfig.UserPDFBin
        PDFEXE = EngineConfig.PDFLaunchApp
        PDFArgs = EngineConfig.PDFLaunchArgs

        If PageRef.PDF = "" Then
            Notify("No PDF was specified for this link, so it could not be launched.", Priority.Orange)
        Else
            PDFfile = PageRef.PDF
            ' A trailing backslash is stripped from the user's PDF folder before it replaces
            ' %path% in the PDF reference.
            If PDFBin.EndsWith("\") Then PDFBin = RemoveFromEnd(PDFBin, "\")
            ' ReplaceAll's return value is ignored, and the same variables are read afterward, so
            ' each call's effect on its first argument is what the code depends on.
            ReplaceAll(PDFfile, "%path%", PDFBin)
            ' Argument substitution happens only when the resolved file exists. Otherwise an
            ' orange notification names the path that was checked.
            If FileExists(PDFfile) Then
                ' %page% and %file% are filled into the configured argument template. No quotes
                ' are added here, so any quoting around a path with spaces has to come from the
                ' template.
                ReplaceAll(PDFArgs, "%page%", PageRef.PDFPage.ToString)
                ReplaceAll(PDFArgs, "%file%", PDFfile)
                Dim PDFLauncher As New System.Diagnostics.ProcessStartInfo
                PDFLauncher.FileName = PDFEXE
                PDFLauncher.Arguments = PDFArgs
                Try
                    ' Any failure to start the configured reader is caught and reported as two
                    ' notifications, the second suggesting a full path to the executable.
                    System.Diagnostics.Process.Start(PDFLauncher)
                Catch ex As Exception
                    Notify("PDFLaunch: Your selected PDF launcher could not be launched by Windows.", Priority.Red)
                    Notify("PDFLaunch: This may be because it isn't registered, which some 'portable' readers are not. Try including the full path to the EXE file in the 'PDF reader' box in Options.")
                End Try
            Else
                Notify("PDF '" & PDFfile & "' was not found, so it could not be launched.", Priority.Orange)
            End If
        End If
    End Sub
#End Region

#Region " Modified Sanitiser "
    ''' <summary>
    ''' vbNewLine pairs are replaced first. If single characters went first, a CR/LF pair would
    ''' become "&lt;CR&gt;&lt;LF&gt;" instead of "&lt;CRLF&gt;". For example, "a" CR LF "b" becomes
    ''' "a&lt;CRLF&gt;b".
    ''' </summary>
    Function MakeLineBreakSafe(ByVal InputString As String) As String
        ReplaceAll(InputString, vbNewLine, "<CRLF>")
        ReplaceAll(InputString, vbCr, "<CR>")
        ReplaceAll(InputString, vbLf, "<LF>")
        Return InputString
    End Function
#End Region
End Module 'modHelperFunctions 
