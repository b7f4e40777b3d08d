Public Module modHelperFunctions

#Region "Names and Files"

    Public Sub SepNameAndPrefix(ByVal PrefixAndName As String,
                                ByRef prefix As String, ByRef justname As String)
        Dim p As String

        ' Matching is case-insensitive because only this lowered copy is tested. The returned
        ' prefix and name are cut from the original, so their case is kept.
        p = LCase(PrefixAndName)

        ' Every test includes the colon, and each prefix has its only colon at its end. No shorter
        ' prefix can therefore match the start of a longer one, and the branch order does not
        ' change the result. A new prefix of length n needs Left(..., n - 1) and Mid(..., n + 1)
        ' to drop the colon. Example: "AD:Combat Reflexes" gives prefix "AD" and name "Combat
        ' Reflexes".
        If p = "" Then
            ' Empty input gives two empty strings.
            prefix = ""
            justname = ""

        ElseIf Left(p, 13) = "equipmentcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 12)                         ' category
            ' Text after the colon is not trimmed, so "ad: Luck" yields " Luck" with a leading
            ' space.
            justname = Mid(PrefixAndName, 14)                         ' item name
        ElseIf Left(p, 11) = "featurecat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 10)                         ' category
            justname = Mid(PrefixAndName, 12)                         ' item name

        ElseIf Left(p, 9) = "disadcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 8)                         ' category
            justname = Mid(PrefixAndName, 10)                         ' item name
        ElseIf Left(p, 9) = "powercat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 8)                         ' category
            justname = Mid(PrefixAndName, 10)                         ' item name
        ElseIf Left(p, 9) = "skillcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 8)                         ' category
            justname = Mid(PrefixAndName, 10)                         ' item name
        ElseIf Left(p, 9) = "spellcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 8)                         ' category
            justname = Mid(PrefixAndName, 10)                         ' item name
        ElseIf Left(p, 9) = "equipcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 8)                         ' category
            justname = Mid(PrefixAndName, 10)                         ' item name
        ElseIf Left(p, 9) = "features:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 8)                         ' category
            justname = Mid(PrefixAndName, 10)                         ' item name
        ElseIf Left(p, 8) = "package:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 7)                         ' category
            justname = Mid(PrefixAndName, 9)                         ' item name
        ElseIf Left(p, 9) = "template:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 8)                         ' category
            justname = Mid(PrefixAndName, 10)                         ' item name
        ElseIf Left(p, 8) = "samecat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 7)                         ' category
            justname = Mid(PrefixAndName, 9)                         ' item name
        ElseIf Left(p, 8) = "langcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 7)                         ' category
            justname = Mid(PrefixAndName, 9)                         ' item name
        ElseIf Left(p, 8) = "cultcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 7)                         ' category
            justname = Mid(PrefixAndName, 9)                         ' item name
        ElseIf Left(p, 8) = "feature:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 7)                         ' category
            justname = Mid(PrefixAndName, 9)                         ' item name

        ElseIf Left(p, 7) = "disads:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 6)                         ' category
            justname = Mid(PrefixAndName, 8)                         ' item name
        ElseIf Left(p, 7) = "quirks:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 6)                         ' category
            justname = Mid(PrefixAndName, 8)                         ' item name
        ElseIf Left(p, 7) = "powers:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 6)                         ' category
            justname = Mid(PrefixAndName, 8)                         ' item name

        ElseIf Left(p, 6) = "adcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "lacat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "cucat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "dicat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "pocat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "skcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "spcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "eqcat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "tecat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "pacat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "fecat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name

        ElseIf Left(p, 6) = "disad:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "quirk:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "power:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "equip:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name
        ElseIf Left(p, 6) = "stats:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 5)                         ' category
            justname = Mid(PrefixAndName, 7)                         ' item name

        ElseIf Left(p, 5) = "stat:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 4)                         ' category
            justname = Mid(PrefixAndName, 6)                         ' item name

        ElseIf Left(p, 4) = "ads:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 3)                         ' category
            justname = Mid(PrefixAndName, 5)                         ' item name

        ElseIf Left(p, 3) = "st:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "at:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "ad:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "di:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "qu:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "po:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "pe:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "sk:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "sp:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "eq:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "ca:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "cl:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "co:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "gr:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "li:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "pa:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "te:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "fe:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "cu:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name
        ElseIf Left(p, 3) = "la:" Then
            ' We have a match
            prefix = Left(PrefixAndName, 2)                         ' category
            justname = Mid(PrefixAndName, 4)                         ' item name

        Else
            ' this gadget has no prefix
            prefix = ""
            ' Unknown prefixes, and input with spaces before the prefix, fall through to here. The
            ' whole input is returned untouched, colon included.
            justname = PrefixAndName
        End If
    End Sub

    Public Sub SepNameAndExt(ByVal NameAndExt As String,
                             ByRef justname As String,
                             ByRef justext As String)
        ' pull apart an item name with optional parenthetical extension
        Dim p As Integer        ' index to opening "("

        ' Both outputs are cleared first, so empty input yields "" for each.
        justname = ""
        justext = ""
        If NameAndExt = "" Then Exit Sub

        ' Only the first "(" splits; any later ones stay inside the extension. A leading "(" gives
        ' an empty name.
        p = InStr(1, NameAndExt, "(", CompareMethod.Text)
        If p > 0 Then
            justname = Trim(Left(NameAndExt, p - 1))
            justext = Mid(NameAndExt, p + 1)
            ' PMatch2 searches only the text after the opening "(". When it returns a position,
            ' that character and everything after it are dropped. When it returns 0, the extension
            ' keeps all remaining text, untrimmed.
            p = PMatch2(justext, MatchContainers.BracesParensQuotes)
            If p > 0 Then justext = Trim(Left(justext, p - 1))

        Else
            ' it's all just a name
            justname = Trim(NameAndExt)
            justext = ""
        End If
    End Sub

    Public Function ReturnFilenameExtension(FileNameAndExt As String) As String
        ' Desc: This function finds the file name's extension
        ' I/P:
        ' O/P: return = filename extension with the leading "."
        Dim fn As String = ""      ' filename with no path or extension
        Dim ext As String = ""      ' extension

        SepFileNameAndExtension(FileNameAndExt, fn, ext)
        Return ext
    End Function

    Public Sub SepFileNameAndExtension(ByVal FileNameAndExt As String,
                                       ByRef FileName As String,
                                       ByRef FileExt As String)
        ' Desc: Just finds the file name's extension
        ' I/P: FileNameAndExt = filename with extension included
        ' O/P
        '   FileName = filename with no extension
        '   FileExt = extension with the leading "."
        Dim d As Integer ' index

        ' Look for the filename extension
        d = InstrBack(-1, FileNameAndExt, ".")
        ' d is a 1-based position. The extension starts at d and keeps the dot, and the name stops
        ' before it. Example: d = 5 in "hero.gca5" gives "hero" and ".gca5". Any path in front
        ' stays in FileName.
        If d > 0 Then
            FileExt = Mid(FileNameAndExt, d)
            FileName = Left(FileNameAndExt, d - 1)
        Else
            FileName = FileNameAndExt
            ' With no dot, the extension is "", which ReturnFilenameExtension passes on.
            FileExt = ""
        End If
    End Sub

    Public Sub ReturnFileNameAndPath(ByVal FileNameWithPath As String,
                                     ByRef FileName As String,
                                     ByRef FilePath As String)
        ' Desc: This function finds the actual filename and the path to that file
        ' I/P: FileNameWithPath = filename or path with filename
        ' O/P
        '   FileName = filename portion
        '   FilePath = path portion
        Dim d As Integer        ' index

        ' Find the last '\' or '/' (paths under Mono have '/')
        d = Math.Max(InstrBack(-1, FileNameWithPath, "\"), InstrBack(-1, FileNameWithPath, "/"))
        If d > 0 Then
            ' Yes, we have a path
            FileName = Mid(FileNameWithPath, d + 1)
            ' FilePath keeps its trailing backslash, so FilePath & FileName rebuilds the input
            ' exactly. Example: "C:\Data\hero.gca5" with d = 8 gives "C:\Data\" and "hero.gca5".
            FilePath = Left(FileNameWithPath, d)
        Else
            ' No, we don't have a path
            FileName = FileNameWithPath
            FilePath = ""
        End If
    End Sub

    Public Sub ReturnURLNameAndPath(ByVal FileNameWithPath As String,
                                     ByRef FileName As String,
                                     ByRef FilePath As String)
        ' identical to conventional path routine, but for forward slashes

        Dim d As Integer        ' index

        ' Find the last '/'
        d = InstrBack(-1, FileNameWithPath, "/")
        If d > 0 Then
            ' Yes, we have a path
            FileName = Mid(FileNameWithPath, d + 1)
            ' This is the same split as the backslash version; the path keeps its trailing "/".
            FilePath = Left(FileNameWithPath, d)
        Else
            ' No, we don't have a path
            FileName = FileNameWithPath
            FilePath = ""
        End If
    End Sub

    Public Function ReturnURLNameWithoutPath(ByVal FileNameWithPath As String) _
     As String
        Dim sName As String = ""
        Dim sPath As String = ""


        ReturnURLNameAndPath(FileNameWithPath, sName, sPath)
        Return sName
    End Function

    Public Sub ReturnFileNameProfileAndPath(ByVal FileNameWithPath As String,
                                            ByRef FileName As String,
                                            ByRef FilePath As String,
                                            ByRef ProfileName As String)
        ' Desc: This function finds the actual filename and the path to that file
        ' I/P: FileNameWithPath = filename or path with filename
        ' O/P
        '   FileName = filename portion
        '   FilePath = path portion
        '   ProfileName = portion after the first ':' in the filename
        Dim d As Integer        ' index

        ' Outputs are reset first, so ProfileName is "" whenever no colon is found.
        FileName = ""
        FilePath = ""
        ProfileName = ""
        ' The path is split off first, so a drive colon such as "C:" stays in FilePath. Only a
        ' colon in the bare file name marks a profile.
        ReturnFileNameAndPath(FileNameWithPath, FileName, FilePath)

        ' Find the first ':'
        d = InStr(1, FileName, ":", CompareMethod.Binary)
        If d > 0 Then
            ' Yes, we have a profile
            ProfileName = Mid(FileName, d + 1)
            FileName = Left(FileName, d - 1)
        End If
    End Sub


    Public Function ReturnFileNameWithFullyQualifiedPath(
     ByVal TypeOfFile As DFTypes,
     ByVal UserOrSys As UserOrSysTypes,
     ByVal FileNameWithPath As String) As String
        ' Desc: This function finds the actual filename and the path to that file and
        ' replaces the path if necessary
        ' I/P: FileNameWithPath = filename or path with filename
        ' O/P
        '   return = filename with its expanded path
        Dim d As Integer        ' index
        Dim SysFolder As String = ""
        Dim UserFolder As String = ""
        Dim FileName As String
        Dim FilePath As String

        ' get some defaults
        ReturnSysAndUserFolders(TypeOfFile, SysFolder, UserFolder)

        ' Find the last '\'
        d = InstrBack(-1, FileNameWithPath, "\")
        If d > 0 Then
            ' Yes, we have a path
            FileName = Mid(FileNameWithPath, d + 1)
            FilePath = Left(FileNameWithPath, d)
        Else
            ' No, we don't have a path
            FileName = FileNameWithPath
            FilePath = ""
        End If

        ' A bare name gets the folder chosen by UserOrSys. Any other UserOrSys value, or a type
        ' whose chosen folder is "", leaves the path empty, and the bare name is returned.
        If String.IsNullOrWhiteSpace(FilePath) Then
            ' add a path if there is no path
            If UserOrSys = UserOrSysTypes.tSysOnly Then
                FilePath = SysFolder
            ElseIf UserOrSys = UserOrSysTypes.tUserOnly Then
                FilePath = UserFolder
            End If
        End If

        ' unpack any shortened folder names
        ReplaceAll(FilePath, "%app%\",
                      EngineConfig.BaseSystemDataFolder)
        ReplaceAll(FilePath, "%sys%\", SysFolder)
        ReplaceAll(FilePath, "%user%\", UserFolder)
        ReplaceAll(FilePath, "%userbase%\", EngineConfig.BaseMyDocsFolder)


        ' Put the Path pieces back together
        FileNameWithPath = FilePath & FileName

        Return FileNameWithPath
    End Function

    Public Function ReturnFileNameWithExpandedMyDocsPath(ByVal FileNameWithPath As String) As String
        Dim sMyDocsPath As String
        sMyDocsPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        ' The backslash is added so that the folder and "%mydocs%\" both carry a separator. The
        ' expanded and shortened forms then convert back and forth without doubling or losing a
        ' "\".
        If sMyDocsPath.EndsWith("\") = False Then
            ' add on a backslash
            sMyDocsPath &= "\"
        End If

        ' Empty input is returned unchanged, before any replacement.
        If FileNameWithPath = "" Then Return FileNameWithPath

        ReplaceAll(FileNameWithPath, "%mydocs%\", sMyDocsPath)

        Return FileNameWithPath
    End Function

    Public Function ReturnFileNameWithShorterMyDocsPath(ByVal FileNameWithPath As String) As String
        Dim sMyDocsPath As String
        sMyDocsPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        If sMyDocsPath.EndsWith("\") = False Then
            ' add on a backslash
            sMyDocsPath &= "\"
        End If

        If FileNameWithPath = "" Then Return FileNameWithPath

        ' A path is shortened only where it contains the My Documents folder followed by a
        ' backslash. The folder named alone, without one, is left as is.
        ReplaceAll(FileNameWithPath, sMyDocsPath, "%mydocs%\")

        Return FileNameWithPath
    End Function


    Public Function ReturnFileNameWithShorterPath(ByVal TypeOfFile As DFTypes,
                                                  ByVal FileNameWithPath As String) As String
        ' shortens the path by replacing the user and system folder paths applicable to
        ' this type of file (e.g., the system folder for images, the user folder for datafiles,
        ' etc) with placeholders (ie %sys%, %user%, %userbase%, %app%). This allows me to save user
        ' folder locations as placeholder values that don't need to change in the Registry
        ' if a user decides to change his system or user folder locations. It also allows smaller
        ' paths to be displayed on the screen.
        ' I/P
        '   TypeOfFile : code for that kind of file (character, image, datafile, plugin, etc)
        '   FileNameWithPath : path and file names that should be checked for places where the
        '       full path can be converted to a shorter path (ie with %%)
        Dim sReturn As String
        Dim SysPath As String = ""
        Dim UserPath As String = ""

        ReturnSysAndUserFolders(TypeOfFile, SysPath, UserPath)

        ' Folders are replaced only when non-empty. fDataSet has no system folder, and
        ' fFastLoadFile and fINIFile have no user folder.
        If Len(SysPath) > 0 Then ReplaceAll(FileNameWithPath, SysPath, "%sys%\")
        If Len(UserPath) > 0 Then _
             ReplaceAll(FileNameWithPath, UserPath, "%user%\")

        ' The base folders are replaced only after %sys% and %user%. If a type's folder sits
        ' inside the My Documents base or the system data folder, replacing the base first would
        ' consume that part and leave "%userbase%\..." instead of the shorter "%user%\". This step
        ' is gated on UserPath, so types with no user folder never get %userbase%.
        If Len(UserPath) > 0 Then _
                  ReplaceAll(FileNameWithPath,
                             EngineConfig.BaseMyDocsFolder,
                             "%userbase%\")

        ' %app% is applied for every type, and last.
        ReplaceAll(FileNameWithPath, EngineConfig.BaseSystemDataFolder, "%app%\")
        sReturn = FileNameWithPath

        Return sReturn

    End Function

    Public Sub ReturnSysAndUserFolders(ByVal TypeOfFile As DFTypes,
                                       ByRef SysFolder As String,
                                       ByRef UserFolder As String)

        ' Both outputs are assigned on every branch. fFastLoadFile uses the user library as its
        ' system folder, and fINIFile uses the application data folder. Any type not listed gets
        ' no system folder and the My Documents base as its user folder.
        If TypeOfFile = DFTypes.fCharacter Then
            SysFolder = EngineConfig.SystemCharacterBin
            UserFolder = EngineConfig.UserCharacterBin
        ElseIf TypeOfFile = DFTypes.fDatafile Then
            SysFolder = EngineConfig.SystemBookBin
            UserFolder = EngineConfig.UserBookBin
        ElseIf TypeOfFile = DFTypes.fDataSet Then
            SysFolder = ""
            UserFolder = EngineConfig.UserLibraryBin
        ElseIf TypeOfFile = DFTypes.fFastLoadFile Then
            SysFolder = EngineConfig.UserLibraryBin
            UserFolder = ""
        ElseIf TypeOfFile = DFTypes.fINIFile Then
            SysFolder = EngineConfig.BaseAppDataFolder
            UserFolder = ""
        ElseIf TypeOfFile = DFTypes.fImage Then
            SysFolder = EngineConfig.SystemImageBin
            UserFolder = EngineConfig.UserImageBin
        ElseIf TypeOfFile = DFTypes.fPlugin Then
            SysFolder = EngineConfig.SystemPluginBin
            UserFolder = EngineConfig.UserPluginBin
        Else
            SysFolder = ""
            UserFolder = EngineConfig.BaseMyDocsFolder
        End If
    End Sub

#End Region

End Module
