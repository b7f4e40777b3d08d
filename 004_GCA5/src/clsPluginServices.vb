' Keeps a record of each loaded plug-in, splits a "sheet:profile" name into its two parts, and
' manages the options of each print-sheet profile. PrintSheetManager holds one SheetOptionsManager
' per profile in a Collection keyed by name. SheetOptionsLoad adds an entry and lets the plug-in
' upgrade and then create its options. SheetOptionsGetPrefs then replaces each option's default
' with the value saved in a settings file, and SheetOptionsSetPrefs writes the current values
' back. Both prefs methods look up SheetOptions(ProfileName) with no check, so the profile must
' have been added before either is called.
Imports C1.Win.C1Command
Imports GCA5.Interfaces
Imports GCA5Engine
''' <summary>
''' Holds the descriptive data and type flags for one plug-in, together with the plug-in object
''' itself.
''' </summary>
Public Class PluginReference

    Public Property PluginClassInfo As modPluginServices.AvailablePlugin
    Public Property PluginPath As String
    Public Property PluginName As String
    Public Property PluginDescription As String
    Public Property PluginVersion As String
    Public Property PlugInObject As GCA5.Interfaces.IBasicPlugin
    Public Property IsPrintSheet As Boolean = False
    Public Property IsExportSheet As Boolean = False
    Public Property IsControl As Boolean = False
    Public Property IsDisabled As Boolean = False
    Public Property IsVirtual As Boolean = False
    Public Property IsBuiltIn As Boolean = False
    ''' <summary>
    ''' Builds a single-line dump of the form {Key=Value},{Key=Value}. CRLF in the description is
    ''' replaced by a literal \n so that a multi-line description cannot break the line. The Boolean
    ''' flags are rendered through string concatenation as True or False.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim RetVal As String = ""
        RetVal = "{ClassName=" & PluginClassInfo.ClassName & "}"
        RetVal &= ",{AssemblyPath=" & PluginClassInfo.AssemblyPath & "}"
        RetVal &= ",{PluginPath=" & PluginPath & "}"
        RetVal &= ",{PluginName=" & PluginName & "}"
        RetVal &= ",{PluginDescription=" & Replace(PluginDescription, vbCrLf, "\n") & "}"
        RetVal &= ",{PluginVersion=" & PluginVersion & "}"

        RetVal &= ",{IsPrintSheet=" & IsPrintSheet & "}"
        RetVal &= ",{IsExportSheet=" & IsExportSheet & "}"
        RetVal &= ",{IsDisabled=" & IsDisabled & "}"
        RetVal &= ",{IsVirtual=" & IsVirtual & "}"
        RetVal &= ",{IsControl=" & IsControl & "}"
        RetVal &= ",{IsBuiltIn=" & IsBuiltIn & "}"

        Return RetVal
    End Function

End Class

''' <summary>
''' The FullName setter is the only writer of the two derived fields, so SheetName and v always
''' reflect the most recently assigned full name.
''' </summary>
Public Class ProfileName
    Private pFullName As String = ""
    Private pSheetNameOnly As String = ""
    Private pProfileNameOnly As String = ""

    Public Property FullName() As String
        Get
            Return pFullName
        End Get
        Set(ByVal value As String)
            pFullName = value
            Call SetNameValues()
        End Set
    End Property
    Public ReadOnly Property SheetName() As String
        Get
            Return pSheetNameOnly
        End Get
    End Property
    ''' <summary>
    ''' Returns the text after the last colon of FullName, or an empty string when FullName has no
    ''' colon.
    ''' </summary>
    Public ReadOnly Property v() As String
        Get
            Return pProfileNameOnly
        End Get
    End Property

    ''' <summary>
    ''' Splits at the last colon only, so earlier colons stay in the sheet part. For example,
    ''' "Main:Default:Mine" gives sheet "Main:Default" and profile "Mine". "A:" gives sheet "A" and
    ''' an empty profile. A name with no colon becomes the whole sheet name with an empty profile.
    ''' </summary>
    Private Sub SetNameValues()
        Dim i As Integer = 0

        i = InStrRev(pFullName, ":")
        If i > 0 Then
            pSheetNameOnly = Microsoft.VisualBasic.Left(pFullName, i - 1)
            pProfileNameOnly = Microsoft.VisualBasic.Mid(pFullName, i + 1)
        Else
            pSheetNameOnly = pFullName
            pProfileNameOnly = ""
        End If
    End Sub

End Class

<Serializable()>
Public Class PrintSheetManager

    ''' <summary>
    ''' A VB Collection whose string keys are case-insensitive. Clear replaces it with a new, empty
    ''' Collection.
    ''' </summary>
    Private SheetOptions As New Collection
    ''' <summary>
    ''' Only the file name is stored here. The prefs methods prepend a folder to it when no other
    ''' path or name is passed.
    ''' </summary>
    Private CurrentPrefsFile As String = "sheetoptions.prefs"

    Public Property PrefsFile() As String
        Get
            Return CurrentPrefsFile
        End Get
        Set(ByVal value As String)
            CurrentPrefsFile = value
        End Set
    End Property

    Public Sub Clear()
        SheetOptions = New Collection
    End Sub

    Public Function Contains(ProfileName As String)
        Return SheetOptions.Contains(ProfileName)
    End Function

    ''' <summary>
    ''' Each name is also used as the key, so Add throws if two stored entries report the same
    ''' SheetName. The entries are stored under different keys depending on which add method was
    ''' used.
    ''' </summary>
    Public Function AllSheetNames() As Collection
        Dim RetVal As New Collection
        For Each SheetOptionManager As SheetOptionsManager In SheetOptions
            RetVal.Add(SheetOptionManager.SheetName, SheetOptionManager.SheetName)
        Next
        Return (RetVal)
    End Function
    ''' <summary>
    ''' Keyed by the object's own SheetName. If that key already exists, the call returns silently:
    ''' the existing entry is kept, and the new object's InSheetOptions is left untouched.
    ''' </summary>
    Public Sub SheetOptionsManagerAdd(NewSheetOptions As SheetOptionsManager, Optional InSheetOptions As Boolean = False)
        If SheetOptions.Contains(NewSheetOptions.SheetName) Then Exit Sub
        NewSheetOptions.InSheetOptions = InSheetOptions
        Call SheetOptions.Add(NewSheetOptions, NewSheetOptions.SheetName)
    End Sub
    ''' <summary>
    ''' Keyed by the ProfileName string passed in. A duplicate is ignored silently, so an existing
    ''' entry keeps its options and flag.
    ''' </summary>
    Public Sub SheetOptionsAdd(ProfileName As String, Optional InSheetOptions As Boolean = False)
        If SheetOptions.Contains(ProfileName) Then Exit Sub
        Dim NewSheetOptions As SheetOptionsManager = New SheetOptionsManager(ProfileName)
        NewSheetOptions.InSheetOptions = InSheetOptions
        Call SheetOptions.Add(NewSheetOptions, ProfileName)
    End Sub

    ''' <summary>
    ''' Same as SheetOptionsAdd, but reports False for an existing key instead of ignoring it
    ''' silently. It leaves InSheetOptions at the manager's own initial value.
    ''' </summary>
    Public Function SheetOptionsAdded(ProfileName As String) As Boolean
        If SheetOptions.Contains(ProfileName) Then Return (False)
        Dim NewSheetOptions As SheetOptionsManager = New SheetOptionsManager(ProfileName)
        Call SheetOptions.Add(NewSheetOptions, ProfileName)
        Return (True)
    End Function
    ''' <summary>
    ''' Empty optional arguments fall back to the profile name, the app-data folder and
    ''' CurrentPrefsFile. This allows one profile's options to be filled from another section name
    ''' or file. The folder and the file name are joined with no separator added, so the folder text
    ''' must already end in one.
    ''' </summary>
    Public Sub SheetOptionsGetPrefs(ProfileName As String, Optional OtherName As String = "", Optional OtherFilePath As String = "", Optional OtherFileName As String = "")

        Dim SectionName As String
        Dim PrefsFile As String
        Dim MySheetOption As SheetOptionsManager

        If OtherName = "" Then OtherName = ProfileName
        If OtherFilePath = "" Then OtherFilePath = EngineConfig.BaseAppDataFolder
        If OtherFileName = "" Then OtherFileName = CurrentPrefsFile

        SectionName = OtherName
        PrefsFile = OtherFilePath & OtherFileName
        Dim MySettings As New SettingsManager(PrefsFile)
        MySettings.CurrentSectionName = SectionName
        MySheetOption = SheetOptions(ProfileName)

        Dim i, MaxI As Integer

        Dim OptionName As String
        Dim aColor As Color
        Dim aFont As Font
        Dim aValueInt As Integer
        Dim aString As String
        Dim aValueULong As ULong
        Dim aList() As String
        Dim aListUBound As Integer
        Dim aListCompareCount As Integer
        Dim aStringList As String
        Dim NewStringList As String
        Dim aStringVal As String
        Dim defStringList As String
        Dim defStringVal As String
        Dim OptionsMaxUBound As Integer

        Dim aOptionType As OptionType

        ' Options are 1-based. For each type the current default becomes the fallback for the
        ' settings read, so a key that is missing from the file keeps the default.
        MaxI = MySheetOption.OptionCount
        For i = 1 To MaxI
            OptionName = MySheetOption.Name(i)
            aOptionType = MySheetOption.Type(i)
            Select Case aOptionType
                Case OptionType.Undefined
                    aString = CStr(MySheetOption.DefaultValue(i))
                    aString = MySettings.StringValue(SectionName, OptionName, aString)
                    MySheetOption.Value(i) = aString
                Case OptionType.Heading, OptionType.SpecialAdvantageData, OptionType.Special
                    'skip
                Case OptionType.vbColor
                    aColor = MySheetOption.DefaultValue(i)
                    aColor = MySettings.ColorValue(SectionName, OptionName, aColor)
                    MySheetOption.Value(i) = aColor
                Case OptionType.vbFont
                    aFont = MySheetOption.DefaultValue(i)
                    aFont = MySettings.FontValue(SectionName, OptionName, aFont)
                    MySheetOption.Value(i) = aFont
                Case OptionType.vbString
                    aString = CStr(MySheetOption.DefaultValue(i))
                    aString = MySettings.StringValue(SectionName, OptionName, aString)
                    MySheetOption.Value(i) = aString
                Case OptionType.vbBoolean
                    ' Stored as Yes/No text, whereas vbLongBoolean below is stored as True/False.
                    ' SetBooleanValueFromString parses whichever text comes back.
                    aString = "No"
                    If MySheetOption.DefaultValue(i) = True Then aString = "Yes"
                    aString = MySettings.StringValue(SectionName, OptionName, aString)
                    MySheetOption.SetBooleanValueFromString(i, aString)
                Case OptionType.vbLongBoolean
                    aString = "False"
                    If MySheetOption.DefaultValue(i) = True Then aString = "True"
                    aString = MySettings.StringValue(SectionName, OptionName, aString)
                    MySheetOption.SetBooleanValueFromString(i, aString)
                Case OptionType.vbLongText
                    aString = CStr(MySheetOption.DefaultValue(i))
                    aString = MySettings.StringValue(SectionName, OptionName, aString)
                    MySheetOption.Value(i) = aString
                Case OptionType.vbInteger
                    aValueInt = CInt(MySheetOption.DefaultValue(i))
                    aValueInt = MySettings.IntegerValue(SectionName, OptionName, aValueInt)
                    MySheetOption.Value(i) = aValueInt
                Case OptionType.vbULong
                    aValueULong = CULng(MySheetOption.DefaultValue(i))
                    aValueULong = MySettings.UnsignedLongValue(SectionName, OptionName, aValueULong)
                    MySheetOption.Value(i) = aValueULong
                Case OptionType.vbListBoolean_1Based
                    ' An array default is serialized with "|" to give the fallback. A non-array
                    ' default gives an empty fallback string.
                    If TypeOf MySheetOption.DefaultValue(i) Is Array Then
                        aString = ReturnSettingsStringFromBooleanArray_ZeroBased(MySheetOption.DefaultValue(i), "|")
                    Else
                        aString = ""
                    End If
                    aString = MySettings.StringValue(SectionName, OptionName, aString)
                    MySheetOption.SetListValueFromString(i, aString, "|")
                ' The default array is used as the fallback only when its upper bound matches the
                ' option's current List. Otherwise the List itself is serialized as the fallback.
                ' After the read, a parsed value whose upper bound differs from the List's is
                ' discarded and the fallback is applied instead. For example, if List has upper
                ' bound 3 and the file holds "a|b", the result falls back so that the count stays
                ' at 3.
                Case OptionType.vbStringList_1Based
                    OptionsMaxUBound = 0
                    aListUBound = 0
                    If TypeOf MySheetOption.DefaultValue(i) Is Array Then
                        OptionsMaxUBound = UBound(MySheetOption.DefaultValue(i))
                        defStringList = ReturnSettingsStringFromStringArray_ZeroBased(MySheetOption.DefaultValue(i), "|")
                    Else
                        defStringList = ""
                    End If
                    aListUBound = UBound(MySheetOption.List(i))
                    If OptionsMaxUBound <> aListUBound Then defStringList = ""
                    If defStringList = "" Then
                        aStringList = ReturnSettingsStringFromStringArray_ZeroBased(MySheetOption.List(i), "|")
                    Else
                        aStringList = defStringList
                    End If
                    NewStringList = MySettings.StringValue(SectionName, OptionName, aStringList)
                    MySheetOption.SetListValueFromString(i, NewStringList, "|")
                    If UBound(MySheetOption.Value(i)) <> aListUBound Then
                        Call MySheetOption.SetListValueFromString(i, aStringList, "|")
                    End If
                ' Unlike vbStringList_1Based, no length check is made, so the saved list may have
                ' any number of entries, including empty ones.
                Case OptionType.vbStringListAllowEmptyEntry_ZeroBased
                    If TypeOf MySheetOption.DefaultValue(i) Is Array Then
                        defStringVal = ReturnSettingsStringFromStringArray_ZeroBased(MySheetOption.DefaultValue(i), "|")
                    Else
                        defStringVal = ""
                    End If
                    aStringVal = defStringVal
                    aString = MySettings.StringValue(SectionName, OptionName, aStringVal)
                    MySheetOption.SetListValueFromString(i, aString, "|")
            End Select
        Next i
    End Sub
    ''' <summary>
    ''' Ensures an entry exists (an existing one is reused), then runs UpgradeOptions before
    ''' CreateOptions on that same object. Any exception from the plug-in is reported through Notify
    ''' and swallowed, so loading continues and the entry stays in the collection.
    ''' </summary>
    Public Sub SheetOptionsLoad(ProfileName As String, Plugin As IBasicPlugin)
        If IsNothing(Plugin) Then
            Notify("PrintSheetManager.SheetOptionsLoad: Plug-In is NOTHING.", Priority.ProgrammerMistake)
            Exit Sub
        End If
        Call SheetOptionsAdd(ProfileName)
        Dim MySheetOption As SheetOptionsManager
        MySheetOption = SheetOptions(ProfileName)
        Try
            Call Plugin.UpgradeOptions(MySheetOption)
            Call Plugin.CreateOptions(MySheetOption)
        Catch ex As Exception
            Notify("PrintSheetManager.SheetOptionsLoad: Bad plug-in attempt.", Priority.ProgrammerMistake)
            Notify("PrintSheetManager.SheetOptionsLoad: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Unexpected)
        End Try
    End Sub
    ''' <summary>
    ''' Removing a key that is absent is a no-op.
    ''' </summary>
    Public Sub SheetOptionsRemove(ProfileName As String)
        If SheetOptions.Contains(ProfileName) Then SheetOptions.Remove(ProfileName)
    End Sub
    ''' <summary>
    ''' Mirror of SheetOptionsGetPrefs, with the same defaulting of section, folder and file. Each
    ''' value is written under the section set by CurrentSectionName, and nothing reaches disk until
    ''' Save at the end.
    ''' </summary>
    Public Sub SheetOptionsSetPrefs(ProfileName As String, Optional OtherName As String = "", Optional OtherFilePath As String = "", Optional OtherFileName As String = "")
        Dim MyEmptyColor As System.Drawing.Color = Nothing
        Dim SectionName As String
        Dim PrefsFile As String
        Dim MySheetOption As SheetOptionsManager

        If OtherName = "" Then OtherName = ProfileName
        If OtherFilePath = "" Then OtherFilePath = EngineConfig.BaseAppDataFolder
        If OtherFileName = "" Then OtherFileName = CurrentPrefsFile

        SectionName = OtherName
        PrefsFile = OtherFilePath & OtherFileName
        Dim MySettings As New SettingsManager(PrefsFile)
        MySettings.CurrentSectionName = SectionName
        MySheetOption = SheetOptions(ProfileName)

        Dim i, MaxI As Integer

        Dim OptionName As String
        Dim aOptionType As OptionType

        ' The loop is bounded by OptionsCount here, whereas SheetOptionsGetPrefs uses OptionCount.
        MaxI = MySheetOption.OptionsCount
        For i = 1 To MaxI
            OptionName = MySheetOption.Name(i)
            aOptionType = MySheetOption.Type(i)
            Select Case aOptionType
                Case OptionType.Undefined
                    MySettings.StringValue(OptionName) = CStr(MySheetOption.Value(i))
                Case OptionType.SpecialAdvantageData, OptionType.Special
                    'skip
                Case OptionType.vbColor
                    ' If the stored value is Nothing, the empty Color structure is written
                    ' instead.
                    MySettings.ColorValue(OptionName) = If(MySheetOption.Value(i), MyEmptyColor)
                Case OptionType.vbFont
                    MySettings.FontValue(OptionName) = MySheetOption.Value(i)
                Case OptionType.vbString : MySettings.StringValue(OptionName) = CStr(MySheetOption.Value(i))
                ' The same helper is used for both Boolean kinds.
                Case OptionType.vbBoolean : MySettings.StringValue(OptionName) = MySheetOption.StringFromBooleanValue(i)
                Case OptionType.vbLongBoolean : MySettings.StringValue(OptionName) = MySheetOption.StringFromBooleanValue(i)
                Case OptionType.vbLongText : MySettings.StringValue(OptionName) = CStr(MySheetOption.Value(i))
                Case OptionType.vbInteger : MySettings.IntegerValue(OptionName) = CInt(MySheetOption.Value(i))
                Case OptionType.vbULong : MySettings.UnsignedLongValue(OptionName) = CULng(MySheetOption.Value(i))
                Case OptionType.vbListBoolean_1Based : MySettings.StringValue(OptionName) = MySheetOption.StringFromListValue(i, "|")
                Case OptionType.vbStringList_1Based : MySettings.StringValue(OptionName) = MySheetOption.StringFromListValue(i, "|")
                Case OptionType.vbStringListAllowEmptyEntry_ZeroBased : MySettings.StringValue(OptionName) = MySheetOption.StringFromListValue(i, "|")
                ' Headings carry no value, so nothing is written for them.
                Case OptionType.Heading
            End Select
        Next i
        MySettings.Save()
    End Sub
    ''' <summary>
    ''' Unlike SheetOptionsLoad, this requires the entry to exist already and does not catch
    ''' exceptions thrown by the plug-in.
    ''' </summary>
    Public Sub SheetOptionsUpgrade(ProfileName As String, Plugin As IBasicPlugin)
        Dim MySheetOption As SheetOptionsManager
        If SheetOptions.Contains(ProfileName) Then
            MySheetOption = SheetOptions.Item(ProfileName)
        Else
            Notify("clsPrintSheetManager.SheetOptionsUpgrade: Early Exit: No SheetOptions found.", Priority.ProgrammerMistake)
            Exit Sub
        End If
        Call Plugin.UpgradeOptions(MySheetOption)
    End Sub

    ''' <summary>
    ''' For an unknown profile this returns a fresh SheetOptionsManager that is not added to the
    ''' collection. Changes made to it are therefore not seen by the prefs methods.
    ''' </summary>
    Public Function OptionsSheet(ProfileName As String) As SheetOptionsManager
        If SheetOptions.Contains(ProfileName) Then
            Return (SheetOptions.Item(ProfileName))
        Else
            Return (New SheetOptionsManager(ProfileName))
        End If
    End Function

End Class
