' Keeps an in-memory set of SheetOption objects for one sheet, and separately reads and writes
' single option values in a settings file through SettingsManager. AddOption stores options under
' a trimmed, lower-case key. Indexed properties and typed Value* getters then reach them by that
' key or by 1-based position, and they record lookup misses in a shared error code instead of
' throwing. The File* methods never touch the collection. Each opens the file named by the path
' and file-name fields, uses the sheet name as the section and the option name as the key, and
' setters save at once, so changing those fields redirects every later file call.
Imports System.Text

''' <summary>
''' Marked Serializable, so the fields below make up the state of a serialized instance.
''' </summary>
<Serializable()> Public Class SheetOptionsManager
    ''' <summary>
    ''' Last error code: 0 after a successful AddOption, 1 for a duplicate name, 3 for an empty or
    ''' numeric name, 5 for a failed lookup, 99 for a failed add. Only AddOption clears it, so a 5
    ''' from an earlier lookup stays visible through ErrorCode until the next AddOption.
    ''' </summary>
    Private pError As Integer
    Private MySheetName As String
    Private MySettingsFileName As String
    ''' <summary>
    ''' Joined directly in front of the file name with no separator added, so it must end with a
    ''' folder separator for the File* methods to reach the intended file.
    ''' </summary>
    Private MySettingsFilePath As String
    ''' <summary>
    ''' Holds SheetOption objects keyed by their trimmed, lower-case name. Collection key lookups
    ''' ignore case, and a numeric index selects by 1-based position instead of by key.
    ''' </summary>
    Private MyOptions As Collection

    Public Function SheetName() As String
        Return MySheetName
    End Function

    Public Function SettingsFileName() As String
        Return MySettingsFileName
    End Function

    Public Function SettingsFilePath() As String
        Return MySettingsFilePath
    End Function

    ''' <summary>
    ''' OptionCount and OptionsCount both return the number of options added since the last
    ''' InitializeData.
    ''' </summary>
    Public Function OptionCount() As Integer
        Return MyOptions.Count
    End Function

    Public Function OptionsCount() As Integer
        Return MyOptions.Count
    End Function

    ''' <summary>
    ''' Only repoints later File* calls; options already in the collection are neither saved to the
    ''' old file nor reloaded from the new one.
    ''' </summary>
    Public Sub ChangeFileSettings(NewSheetName As String, NewSettingsFileName As String, NewSettingsFilePath As String)
        MySheetName = NewSheetName
        MySettingsFileName = NewSettingsFileName
        MySettingsFilePath = NewSettingsFilePath
    End Sub

    ''' <summary>
    ''' Index may be a name key or a 1-based position. On a miss the error code becomes 5 and a
    ''' freshly constructed SheetOption is returned rather than Nothing, so the result alone does
    ''' not reveal the miss.
    ''' </summary>
    Public Function SheetOption(Index) As SheetOption
        Dim ReturnValue As New SheetOption
        Try
            ReturnValue = CType(MyOptions.Item(Index), SheetOption)
            Return ReturnValue
        Catch ex As Exception
            pError = 5
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Default property, so manager(Index) reads or sets the option's Name. Setting it changes only
    ''' the object's Name; the collection key stays the name the option was added under, so later
    ''' lookups must still use the old name.
    ''' </summary>
    Default Public Property Name(Index) As String
        Get
            Dim oOption As SheetOption

            Try
                oOption = CType(MyOptions.Item(Index), SheetOption)
                Return oOption.Name
            Catch ex As Exception
                pError = 5
            End Try

            Return ""
        End Get
        Set(value As String)
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                oOption.Name = value
            Catch ex As Exception
                pError = 5
            End Try
        End Set
    End Property

    ''' <summary>
    ''' On a failed lookup the getter reports OptionType.Var and sets error 5, and the setter
    ''' changes nothing apart from the error code.
    ''' </summary>
    Public Property Type(Index) As OptionType
        Get
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                Return oOption.Type
            Catch ex As Exception
                pError = 5
            End Try
            Return OptionType.Var
        End Get
        Set(value As OptionType)
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                oOption.Type = value
            Catch ex As Exception
                pError = 5
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Same lookup pattern: a missing option yields Nothing with error 5, and the setter stores
    ''' only into an option that exists.
    ''' </summary>
    Public Property DefaultValue(Index) As Object
        Get
            Dim oOption As SheetOption

            Try
                oOption = CType(MyOptions.Item(Index), SheetOption)
                Return oOption.DefaultValue
            Catch ex As Exception
                pError = 5
            End Try
            Return Nothing
        End Get
        Set(value As Object)
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                oOption.DefaultValue = value
            Catch ex As Exception
                pError = 5
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Untyped access to the current value; the Value* functions below give typed reads by name.
    ''' </summary>
    Public Property Value(Index) As Object
        Get
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                Return oOption.Value
            Catch ex As Exception
                pError = 5
            End Try
            Return Nothing
        End Get
        Set(value As Object)
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                oOption.Value = value
            Catch ex As Exception
                pError = 5
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Checks presence with Contains first, so a missing name returns 0 with error 5 and no
    ''' exception. Only absence is handled, though: a stored value that CType cannot convert to
    ''' Integer still throws to the caller.
    ''' </summary>
    Public Function ValueInt(ByVal Index As String) As Integer
        If MyOptions.Contains(Index) = True Then
            Dim oOption As SheetOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, Integer)
        Else
            pError = 5
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Same pattern as ValueInt, returning False when the name is absent.
    ''' </summary>
    Public Function ValueBoolean(ByVal Index As String) As Boolean
        If MyOptions.Contains(Index) = True Then
            Dim oOption As SheetOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, Boolean)
        Else
            pError = 5
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same pattern, returning 0 as a ULong when the name is absent.
    ''' </summary>
    Public Function ValueULong(ByVal Index As String) As ULong
        If MyOptions.Contains(Index) = True Then
            Dim oOption As SheetOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, ULong)
        Else
            pError = 5
        End If

        Return 0
    End Function

    Public Function ValueDouble(ByVal Index As String) As Double
        If MyOptions.Contains(Index) = True Then
            Dim oOption As SheetOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, Double)
        Else
            pError = 5
        End If

        Return 0
    End Function

    ''' <summary>
    ''' A missing name gives an empty string, while a stored Nothing converts to Nothing rather than
    ''' to an empty string.
    ''' </summary>
    Public Function ValueString(ByVal Index As String) As String
        If MyOptions.Contains(Index) = True Then
            Dim oOption As SheetOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, String)
        Else
            pError = 5
        End If
        Return ""
    End Function

    ''' <summary>
    ''' When the name is absent, the fallback is a one-element array holding False.
    ''' </summary>
    Public Function ValueBooleanArray(ByVal Index As String) As Boolean()
        Dim ReturnValue(0) As Boolean
        If MyOptions.Contains(Index) = True Then
            Dim oOption As SheetOption = CType(MyOptions.Item(Index), SheetOption)
            ReturnValue = CType(oOption.Value, Boolean())
            Return ReturnValue
        Else
            pError = 5
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Unlike ValueBooleanArray, the miss case returns the Value of a throw-away ListArray
    ''' SheetOption, so the fallback is whatever that constructor starts with.
    ''' </summary>
    Public Function ValueListArray(ByVal Index As String) As Boolean()
        Dim oOption As New SheetOption(OptionType.ListArray)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, Boolean())
        Else
            pError = 5
        End If
        Return CType(oOption.Value, Boolean())
    End Function

    ''' <summary>
    ''' This reader and those after it share one shape. A throw-away SheetOption of the matching
    ''' OptionType supplies the fallback value when the name is absent, and error 5 is set.
    ''' </summary>
    Public Function ValueColor(ByVal Index As String) As System.Drawing.Color
        Dim oOption As New SheetOption(OptionType.Color)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, System.Drawing.Color)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, System.Drawing.Color)
    End Function

    Public Function ValueFont(ByVal Index As String) As System.Drawing.Font
        Dim oOption As New SheetOption(OptionType.Font)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, System.Drawing.Font)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, System.Drawing.Font)
    End Function

    Public Function ValueTrueFalse(ByVal Index As String) As Boolean
        Dim oOption As New SheetOption(OptionType.TrueFalse)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, Boolean)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, Boolean)
    End Function

    Public Function ValueYesNo(ByVal Index As String) As Boolean
        Dim oOption As New SheetOption(OptionType.YesNo)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, Boolean)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, Boolean)
    End Function

    Public Function ValueList(ByVal Index As String) As String
        Dim oOption As New SheetOption(OptionType.List)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, String)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, String)
    End Function

    Public Function ValueListOrdered(ByVal Index As String) As String
        Dim oOption As New SheetOption(OptionType.ListOrdered)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, String)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, String)
    End Function

    Public Function ValueListSelectedOrdered(ByVal Index As String) As String
        Dim oOption As New SheetOption(OptionType.ListSelectedOrdered)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, String)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, String)
    End Function

    ''' <summary>
    ''' Read as ULong like ValueULong, but the fallback comes from a new ListFlag option instead of
    ''' a literal 0.
    ''' </summary>
    Public Function ValueListFlag(ByVal Index As String) As ULong
        Dim oOption As New SheetOption(OptionType.ListFlag)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, ULong)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, ULong)
    End Function

    Public Function ValueListNumber(ByVal Index As String) As Integer
        Dim oOption As New SheetOption(OptionType.ListNumber)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, Integer)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, Integer)
    End Function

    Public Function ValueText(ByVal Index As String) As String
        Dim oOption As New SheetOption(OptionType.Text)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, String)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, String)
    End Function

    Public Function ValueVar(ByVal Index As String) As String
        Dim oOption As New SheetOption(OptionType.Var)

        If MyOptions.Contains(Index) = True Then
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return CType(oOption.Value, String)
        Else
            pError = 5
        End If
        Return CType(oOption.Value, String)
    End Function

    ''' <summary>
    ''' A missing option yields a new SheetOptionDisplayFormat rather than Nothing.
    ''' </summary>
    Public Property DisplayFormat(Index) As SheetOptionDisplayFormat
        Get
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                Return oOption.DisplayFormat
            Catch ex As Exception
                pError = 5
            End Try
            Return New SheetOptionDisplayFormat
        End Get
        Set(value As SheetOptionDisplayFormat)
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                oOption.DisplayFormat = value
            Catch ex As Exception
                pError = 5
            End Try
        End Set
    End Property

    ''' <summary>
    ''' A missing option yields an empty prompt with error 5.
    ''' </summary>
    Public Property UserPrompt(Index) As String
        Get
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                Return oOption.UserPrompt
            Catch ex As Exception
                pError = 5
            End Try
            Return ""
        End Get
        Set(value As String)
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                oOption.UserPrompt = value
            Catch ex As Exception
                pError = 5
            End Try
        End Set
    End Property

    Public Property List(Index) As String()
        Get
            Dim oOption As SheetOption
            Dim ReturnValue() As String

            Try
                oOption = CType(MyOptions.Item(Index), SheetOption)
                Return oOption.List
            Catch ex As Exception
                pError = 5
            End Try

            ' The fallback is a one-element array whose single entry is Nothing, so indexing
            ' element 0 does not throw, but the caller gets a null string.
            ReDim ReturnValue(0)
            Return ReturnValue
        End Get
        Set(value As String())
            Try
                Dim oOption As SheetOption
                oOption = CType(MyOptions.Item(Index), SheetOption)
                oOption.List = value
            Catch ex As Exception
                pError = 5
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the option's own conversion. Because that call sits inside the Try, an
    ''' exception from the conversion also ends as an empty string with error 5, just as a failed
    ''' lookup does.
    ''' </summary>
    Public Function StringFromList(Index) As String
        Try
            Dim oOption As SheetOption
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return oOption.StringFromList
        Catch ex As Exception
            pError = 5
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' The separator defaults to a pipe, the same character the File*ListArray methods split and
    ''' join on.
    ''' </summary>
    Public Function StringFromListValue(Index As Object, Optional Separator As String = "|") As String
        Try
            Dim oOption As SheetOption
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return oOption.StringFromListValue(Separator)
        Catch ex As Exception
            pError = 5
        End Try
        Return ""
    End Function

    Public Function StringFromBooleanValue(Index) As String
        Try
            Dim oOption As SheetOption
            oOption = CType(MyOptions.Item(Index), SheetOption)
            Return oOption.StringFromBooleanValue()
        Catch ex As Exception
            pError = 5
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Only the lookup is guarded: a missing option returns False with error 5. An exception raised
    ''' while the option parses InitString passes to the caller, so True means only that the option
    ''' was found and the call returned.
    ''' </summary>
    Public Function SetListValueFromString(Index As Object, InitString As String, Optional Separator As String = "|") As Boolean
        Dim oOption As SheetOption
        Try
            oOption = CType(MyOptions.Item(Index), SheetOption)
        Catch ex As Exception
            pError = 5
            Return False
        End Try
        oOption.SetListValueFromString(InitString, Separator)
        Return True
    End Function

    ''' <summary>
    ''' This overload also passes a ParserMatch mode through to the option, and the same guard rules
    ''' apply.
    ''' </summary>
    Public Function SetListValueFromString(Index As Object, InitString As String, Separator As String, Matching As ParserMatch) As Boolean
        Dim oOption As SheetOption
        Try
            oOption = CType(MyOptions.Item(Index), SheetOption)
        Catch ex As Exception
            pError = 5
            Return False
        End Try
        oOption.SetListValueFromString(InitString, Separator, Matching)
        Return True
    End Function

    ''' <summary>
    ''' Same guard as SetListValueFromString; parsing of the text is left entirely to the option.
    ''' </summary>
    Public Function SetBooleanValueFromString(Index As Object, InitString As String) As Boolean
        Dim oOption As SheetOption
        Try
            oOption = CType(MyOptions.Item(Index), SheetOption)
        Catch ex As Exception
            pError = 5
            Return False
        End Try
        oOption.SetBooleanValueFromString(InitString)
        Return True
    End Function

    ''' <summary>
    ''' Replaces the option's list rather than its value, with the same lookup-only guard and pipe
    ''' default.
    ''' </summary>
    Public Function SetListFromString(Index As Object, InitString As String, Optional Separator As String = "|") As Boolean
        Dim oOption As SheetOption
        Try
            oOption = CType(MyOptions.Item(Index), SheetOption)
        Catch ex As Exception
            pError = 5
            Return False
        End Try
        oOption.SetListFromString(InitString, Separator)
        Return True
    End Function

    Public Function SetListFromString(Index As Object, InitString As String, Separator As String, Matching As ParserMatch) As Boolean
        Dim oOption As SheetOption
        Try
            oOption = CType(MyOptions.Item(Index), SheetOption)
        Catch ex As Exception
            pError = 5
            Return False
        End Try
        oOption.SetListFromString(InitString, Separator, Matching)
        Return True
    End Function

    ''' <summary>
    ''' Shared by every constructor and by Clear. It resets the sheet name, file location and flags,
    ''' and replaces the collection with an empty one, discarding every added option.
    ''' </summary>
    Private Sub InitializeData()
        MySheetName = "default"
        MySettingsFileName = "sheetoptions.prefs"
        ' The default folder comes from EngineConfig.BaseAppDataFolder and is joined to the file
        ' name as it stands.
        MySettingsFilePath = EngineConfig.BaseAppDataFolder

        MyOptions = New Collection

        InSheetOptions = False
        InSheetView = False
    End Sub

    ''' <summary>
    ''' Successful lookups do not clear the code, so a nonzero value may come from any failure since
    ''' the last AddOption.
    ''' </summary>
    Public Function ErrorCode() As Integer
        Return pError
    End Function

    ''' <summary>
    ''' Keeps the default file name and app-data folder set by InitializeData; only the sheet name,
    ''' which is also the file section, comes from the caller.
    ''' </summary>
    Public Sub New(ByVal TheSheetName As String)
        InitializeData()
        MySheetName = TheSheetName
    End Sub

    ''' <summary>
    ''' InitializeData runs first, so both fields hold their defaults before ReturnFileNameAndPath
    ''' is handed the full path and the two fields.
    ''' </summary>
    Public Sub New(ByVal TheSheetName As String, ByVal TheSettingsFileWithFullPath As String)
        InitializeData()
        MySheetName = TheSheetName
        ReturnFileNameAndPath(TheSettingsFileWithFullPath, MySettingsFileName, MySettingsFilePath)
    End Sub

    ''' <summary>
    ''' The path is stored as given, so it must already end with a folder separator.
    ''' </summary>
    Public Sub New(ByVal TheSheetName As String, ByVal TheSettingsFileName As String, ByVal TheSettingsFilePath As String)
        InitializeData()
        MySheetName = TheSheetName
        MySettingsFileName = TheSettingsFileName
        MySettingsFilePath = TheSettingsFilePath
    End Sub

    ''' <summary>
    ''' Also resets the sheet name to "default" and the file location. PluginHomeFolder keeps its
    ''' value because InitializeData does not touch it.
    ''' </summary>
    Public Sub Clear()
        InitializeData()
    End Sub

    ''' <summary>
    ''' Nothing in this class reads these flags; InitializeData sets both to False.
    ''' </summary>
    Public Property InSheetOptions As Boolean
    Public Property InSheetView As Boolean
    Public Property PluginHomeFolder As String = ""


    ''' <summary>
    ''' Adds under the trimmed, lower-case name while the option keeps its original Name, and
    ''' returns False with a code instead of throwing. Example: "  Font " is stored under "font",
    ''' and a later option named "FONT" is refused with code 1.
    ''' </summary>
    Public Function AddOption(ByVal NewOption As SheetOption) As Boolean
        ' The only place the error code is reset.
        pError = 0

        Dim NewName As String = Trim(NewOption.Name).ToLower
        If NewName = "" Then
            pError = 3
            Return False
        End If

        ' Names that look numeric are refused, which keeps keys distinct from the 1-based
        ' positions an untyped index also accepts. Example: "12" gives code 3.
        If IsNumeric(NewName) = True Then
            pError = 3
            Return False
        End If

        ' The name is already lower case and Collection keys ignore case, so this catches
        ' duplicates that differ only in case or surrounding spaces.
        If MyOptions.Contains(NewName) = True Then
            pError = 1
            Return False
        End If

        ' Any exception from Add maps to code 99.
        Try
            MyOptions.Add(NewOption, NewName)
        Catch ex As Exception
            pError = 99
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Each File* member opens its own SettingsManager on path plus file name and works in the
    ''' section named by the sheet. Setters and deletes save at once, and nothing is cached between
    ''' calls.
    ''' </summary>
    Public Sub FileDeleteOption(ByVal OptionName As String)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)
        iSettings.DeleteProperty(MySheetName, OptionName)
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' Removes the whole section for this sheet from the file and leaves other sections alone; the
    ''' in-memory options are unaffected.
    ''' </summary>
    Public Sub FileDeleteSettings()
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)
        iSettings.DeleteSection(MySheetName)
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' With no default, a missing entry returns whatever ColorValue gives on its own.
    ''' </summary>
    Public Function FileGetColor(ByVal OptionName As String) As System.Drawing.Color
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.ColorValue(MySheetName, OptionName)
    End Function

    Public Function FileGetColor(ByVal OptionName As String, ByVal OptionDefault As System.Drawing.Color) As System.Drawing.Color
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.ColorValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetColor(ByVal OptionName As String, ByVal OptionValue As System.Drawing.Color)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        ' Writes through the indexed ColorValue property, then saves, so each set rewrites the
        ' file.
        iSettings.ColorValue(MySheetName, OptionName) = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' Fonts follow the same read, default-read and write-then-save pattern as colours.
    ''' </summary>
    Public Function FileGetFont(ByVal OptionName As String) As System.Drawing.Font
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.FontValue(MySheetName, OptionName)
    End Function

    Public Function FileGetFont(ByVal OptionName As String, ByVal OptionDefault As System.Drawing.Font) As System.Drawing.Font
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.FontValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetFont(ByVal OptionName As String, ByVal OptionValue As System.Drawing.Font)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.FontValue(MySheetName, OptionName) = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' The Var and Text readers and writers are plain string reads and writes; a missing entry
    ''' gives an empty string unless a default is passed.
    ''' </summary>
    Public Function FileGetVar(ByVal OptionName As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, "")
    End Function

    Public Function FileGetVar(ByVal OptionName As String, ByVal OptionDefault As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetVar(ByVal OptionName As String, ByVal OptionValue As String)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        ' The empty third argument fills the default parameter that the StringValue property
        ' takes; the value assigned is OptionValue.
        iSettings.StringValue(MySheetName, OptionName, "") = OptionValue
        iSettings.Save()
    End Sub

    Public Function FileGetText(ByVal OptionName As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, "")
    End Function

    Public Function FileGetText(ByVal OptionName As String, ByVal OptionDefault As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetText(ByVal OptionName As String, ByVal OptionValue As String)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.StringValue(MySheetName, OptionName, "") = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' Matching ignores case and accepts "yes", "y", "t" or "true"; any other text, including "no",
    ''' "1" or a missing entry, reads as False. Example: a stored "TRUE" gives True, and a stored
    ''' "1" gives False.
    ''' </summary>
    Public Function FileGetYesNo(ByVal OptionName As String) As Boolean
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Dim strBool As String = iSettings.StringValue(MySheetName, OptionName, "")
        Select Case strBool.ToLower
            Case "yes", "y", "t", "true"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function FileGetYesNo(ByVal OptionName As String, ByVal OptionDefault As Boolean) As Boolean
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)
        Dim strDef As String

        ' The Boolean default is turned into "Yes" or "No", so a missing entry falls back to text
        ' that the match below maps back to the same Boolean.
        If OptionDefault = True Then strDef = "Yes" Else strDef = "No"
        Dim strBool As String = iSettings.StringValue(MySheetName, OptionName, strDef)

        Select Case strBool.ToLower
            Case "yes", "y", "t", "true"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Writes "Yes" or "No"; both the YesNo and the TrueFalse readers parse these.
    ''' </summary>
    Public Sub FileSetYesNo(ByVal OptionName As String, ByVal OptionValue As Boolean)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Dim strOption As String
        If OptionValue = True Then strOption = "Yes" Else strOption = "No"

        iSettings.StringValue(MySheetName, OptionName, "") = strOption
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' Uses the same accepted words as FileGetYesNo, so True/False and Yes/No entries read alike.
    ''' </summary>
    Public Function FileGetTrueFalse(ByVal OptionName As String) As Boolean
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Dim strBool As String = iSettings.StringValue(MySheetName, OptionName, "")
        Select Case strBool.ToLower
            Case "yes", "y", "t", "true"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function FileGetTrueFalse(ByVal OptionName As String, ByVal OptionDefault As Boolean) As Boolean
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)
        Dim strDef As String

        ' The default becomes "True" or "False": "true" matches below, and "false" falls to Case
        ' Else.
        If OptionDefault = True Then strDef = "True" Else strDef = "False"
        Dim strBool As String = iSettings.StringValue(MySheetName, OptionName, strDef)

        Select Case strBool.ToLower
            Case "yes", "y", "t", "true"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Writes "True" or "False"; the readers above accept "true" case-insensitively.
    ''' </summary>
    Public Sub FileSetTrueFalse(ByVal OptionName As String, ByVal OptionValue As Boolean)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Dim strOption As String
        If OptionValue = True Then strOption = "True" Else strOption = "False"

        iSettings.StringValue(MySheetName, OptionName, "") = strOption
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' List and ListOrdered values are stored as plain strings with no parsing here.
    ''' </summary>
    Public Function FileGetList(ByVal OptionName As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, "")
    End Function

    Public Function FileGetList(ByVal OptionName As String, ByVal OptionDefault As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetList(ByVal OptionName As String, ByVal OptionValue As String)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.StringValue(MySheetName, OptionName, "") = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' List numbers are read through IntegerValue, with 0 as the default when none is given.
    ''' </summary>
    Public Function FileGetListNumber(ByVal OptionName As String) As Integer
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.IntegerValue(MySheetName, OptionName, 0)
    End Function

    Public Function FileGetListNumber(ByVal OptionName As String, ByVal OptionDefault As Integer) As Integer
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.IntegerValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetListNumber(ByVal OptionName As String, ByVal OptionValue As Integer)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.IntegerValue(MySheetName, OptionName, 0) = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' ULong reads and writes go through UnsignedLongValue, with 0 as the default when none is
    ''' given.
    ''' </summary>
    Public Function FileGetListFlag(ByVal OptionName As String) As ULong
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.UnsignedLongValue(MySheetName, OptionName, 0)
    End Function

    Public Function FileGetListFlag(ByVal OptionName As String, ByVal OptionDefault As ULong) As ULong
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.UnsignedLongValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetListFlag(ByVal OptionName As String, ByVal OptionValue As ULong)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.UnsignedLongValue(MySheetName, OptionName, 0) = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' Decodes a pipe-separated list of flags into a zero-based Boolean array with one element per
    ''' field.
    ''' </summary>
    Public Function FileGetListArray(ByVal OptionName As String) As Boolean()
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Dim MyString As String = iSettings.StringValue(MySheetName, OptionName, "")

        ' Split returns one empty field for an empty string, so a missing entry yields a
        ' single-element array.
        Dim sArray() As String = Split(MyString, "|")
        Dim ReturnValue(UBound(sArray)) As Boolean
        For i As Integer = 0 To UBound(sArray)
            ' Only an exact "0" is False; "1", blanks and any other text count as True. Example:
            ' "1|0||x" gives True, False, True, True.
            If sArray(i) = "0" Then
                ReturnValue(i) = False
            Else
                ReturnValue(i) = True
            End If
        Next

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Takes the default either as a Boolean array, encoded into the pipe string by
    ''' ReturnSettingsStringFromBooleanArray_ZeroBased, or as an already encoded string.
    ''' </summary>
    Public Function FileGetListArray(ByVal OptionName As String, ByVal OptionDefault As Object) As Boolean()
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Dim MyString As String
        If TypeOf OptionDefault Is Array Then
            MyString = ReturnSettingsStringFromBooleanArray_ZeroBased(OptionDefault, "|")
        Else
            MyString = CType(OptionDefault, String)
        End If

        ' The encoded default is used only when the entry is missing; decoding then proceeds
        ' exactly as in the overload above.
        MyString = iSettings.StringValue(MySheetName, OptionName, MyString)

        Dim sArray() As String = Split(MyString, "|")
        Dim ReturnValue(UBound(sArray)) As Boolean
        For i As Integer = 0 To UBound(sArray)
            If sArray(i) = "0" Then
                ReturnValue(i) = False
            Else
                ReturnValue(i) = True
            End If
        Next

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Encodes a Boolean array as "1" and "0" fields joined by pipes, or writes a string as given.
    ''' Example: {True, False, True} is saved as "1|0|1".
    ''' </summary>
    Public Sub FileSetListArray(ByVal OptionName As String, ByVal OptionValue As Object)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Dim MyString As String = ""
        Dim MyBuffer As New StringBuilder
        If TypeOf OptionValue Is Array Then
            ' Element 0 is read before the loop, so the array needs at least one element. Elements
            ' are reached late-bound through the Object parameter.
            If OptionValue(0) = True Then MyBuffer.Append("1") Else MyBuffer.Append("0")
            For i As Integer = 1 To UBound(OptionValue)
                If OptionValue(i) = True Then MyBuffer.Append("|1") Else MyBuffer.Append("|0")
            Next
            MyString = MyBuffer.ToString
        ElseIf TypeOf OptionValue Is String Then
            MyString = CType(OptionValue, String)
        End If

        iSettings.StringValue(MySheetName, OptionName, "") = MyString
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' Ordered lists are kept as the raw string the caller supplies; any ordering lives inside that
    ''' string.
    ''' </summary>
    Public Function FileGetListOrdered(ByVal OptionName As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, "")
    End Function

    Public Function FileGetListOrdered(ByVal OptionName As String, ByVal OptionDefault As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetListOrdered(ByVal OptionName As String, ByVal OptionValue As String)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.StringValue(MySheetName, OptionName, "") = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' General string accessors with the same one-open-per-call and save-on-set behaviour as the
    ''' typed ones above.
    ''' </summary>
    Public Function FileGetStringValue(ByVal OptionName As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, "")
    End Function

    Public Function FileGetStringValue(ByVal OptionName As String, ByVal OptionDefault As String) As String
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.StringValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetStringValue(ByVal OptionName As String, ByVal OptionValue As String)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.StringValue(MySheetName, OptionName, "") = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' General Integer accessors, defaulting to 0 when no default is passed.
    ''' </summary>
    Public Function FileGetIntegerValue(ByVal OptionName As String) As Integer
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.IntegerValue(MySheetName, OptionName, 0)
    End Function

    Public Function FileGetIntegerValue(ByVal OptionName As String, ByVal OptionDefault As Integer) As Integer
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.IntegerValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetIntegerValue(ByVal OptionName As String, ByVal OptionValue As Integer)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.IntegerValue(MySheetName, OptionName, 0) = OptionValue
        iSettings.Save()
    End Sub

    ''' <summary>
    ''' General ULong accessors; a value above the Integer range needs these rather than the Integer
    ''' ones.
    ''' </summary>
    Public Function FileGetULongValue(ByVal OptionName As String) As ULong
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.UnsignedLongValue(MySheetName, OptionName, 0)
    End Function

    Public Function FileGetULongValue(ByVal OptionName As String, ByVal OptionDefault As ULong) As ULong
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        Return iSettings.UnsignedLongValue(MySheetName, OptionName, OptionDefault)
    End Function

    Public Sub FileSetULongValue(ByVal OptionName As String, ByVal OptionValue As ULong)
        Dim iSettings As New SettingsManager(MySettingsFilePath & MySettingsFileName)

        iSettings.UnsignedLongValue(MySheetName, OptionName, 0) = OptionValue
        iSettings.Save()
    End Sub

End Class
