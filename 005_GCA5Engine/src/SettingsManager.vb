' Keeps an INI-style settings file in memory as named sections of named entries, and writes it
' back with a generated header and an index of section line numbers. The constructor settles the
' file path and calls Load, which parses '[section]', 'name = value' and '// ' comment lines into
' keyed Collections of CSetting objects. Save renders them through ToString. Typed properties
' convert between the stored text and Integer, ULong, Single, Boolean, Point, Size, Color and Font
' values, either for a named section or for the current one. Section collections and their names
' are kept in two parallel collections that are added to and removed from together.
Imports System.Drawing

<Serializable()> Public Class SettingsManager
#Region "Variables and Properties"

    ''' <summary>
    ''' Path that Load reads and Save overwrites; the constructor may replace it with a path under
    ''' My Documents.
    ''' </summary>
    Private MySettingsFile As String

    '
    ' Private variables.
    '
    Private MySections As New Collection
    ''' <summary>
    ''' Section names in insertion order, each keyed by itself. It runs parallel to MySections, a
    ''' Collection of per-section Collections keyed by name, each holding CSetting entries keyed by
    ''' property name. For Each over MySections yields the inner collections, not their names, so
    ''' ordered names come from here. Collection keys match without regard to case, so 'General' and
    ''' 'general' are one section.
    ''' </summary>
    Private MySectionNames As New Collection
    ''' <summary>
    ''' Collection that the last section change, lookup or write pointed at; until a section is
    ''' chosen it is an empty collection not registered in MySections.
    ''' </summary>
    Private CurSection As New Collection
    ''' <summary>
    ''' Section used by the single-argument properties; empty means none is chosen, and those
    ''' properties then neither read stored values nor write.
    ''' </summary>
    Private CurSectionName As String = ""
    ''' <summary>
    ''' Scratch entry shared by lookups, writes and Load; it holds the last CSetting touched.
    ''' </summary>
    Private CurProperty As New CSetting

    ''' <summary>
    ''' An existing file is loaded at once. Otherwise the path is kept so Save can create the file
    ''' later, unless its folder is missing; then only the file name is kept, moved into My
    ''' Documents, and loaded if a file of that name already exists there.
    ''' </summary>
    Public Sub New(ByVal SettingsFile As String)
        MySettingsFile = SettingsFile
        If My.Computer.FileSystem.FileExists(MySettingsFile) Then
            Load()
        Else
            Dim FileName As String
            Dim FolderName As String = ""
            FileName = ""
            FileName = My.Computer.FileSystem.GetName(MySettingsFile)
            ' The folder is the path minus its file name, trailing separator included:
            ' 'C:\Missing\app.ini' gives 'app.ini' and 'C:\Missing\'. A bare 'app.ini' gives an
            ' empty folder, which DirectoryExists reports as absent, so the file goes to My
            ' Documents.
            FolderName = Left(MySettingsFile, Len(MySettingsFile) - Len(FileName))
            If Not My.Computer.FileSystem.DirectoryExists(FolderName) Then
                MySettingsFile = My.Computer.FileSystem.GetName(MySettingsFile)
                ' A separator is added only when My Documents lacks a trailing backslash, so the
                ' joined path has exactly one.
                If My.Computer.FileSystem.SpecialDirectories.MyDocuments.EndsWith("\") Then
                    MySettingsFile = My.Computer.FileSystem.SpecialDirectories.MyDocuments & MySettingsFile
                Else
                    MySettingsFile = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & MySettingsFile
                End If
                If My.Computer.FileSystem.FileExists(MySettingsFile) Then
                    Load()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Write-only alias that routes through CurrentSectionName, so it also creates a missing
    ''' section.
    ''' </summary>
    Public WriteOnly Property ChangeSection As String
        Set(ByVal value As String)
            CurrentSectionName = value
        End Set
    End Property

    Public Property CurrentSectionName As String
        Get
            Return CurSectionName
        End Get
        Set(ByVal value As String)
            ' An empty name is ignored and the previous current section stays in place.
            If value = "" Then
                Exit Property
            End If
            ' Selecting an unknown name creates and registers the section, so merely choosing a
            ' section adds it. If nothing is written to it, Save prints it as a bare header and
            ' the next Load drops it.
            If Not MySections.Contains(value) Then
                CurSectionName = value
                CurSection = New Collection
                MySections.Add(CurSection, CurSectionName)
                MySectionNames.Add(CurSectionName, CurSectionName)
            Else
                'section previously exists.
                CurSectionName = value
                ' Keys match without case, so CurSectionName keeps the caller's spelling, which
                ' may differ from the spelling kept in MySectionNames.
                CurSection = MySections(CurSectionName)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live collection, not a copy. Two-argument lookups and writes repoint CurSection,
    ''' so this can refer to a different section than CurrentSectionName names.
    ''' </summary>
    Public ReadOnly Property CurrentSection As Collection
        Get
            Return CurSection
        End Get
    End Property

    ''' <summary>
    ''' Default property, so manager("Section") works. Builds a new collection of the entries' Value
    ''' strings in section order, without names or keys; comment lines contribute empty strings. An
    ''' unknown section gives an empty collection.
    ''' </summary>
    Default Public ReadOnly Property AllSectionValues(ByVal SectionName As String) As Collection
        '
        ' Returns the list of properties for a specific section
        '
        Get
            Dim CurSectionValues As New Collection
            Dim CurSetting As New CSetting
            Dim MyValues As New Collection

            If MySections.Contains(SectionName) Then
                CurSectionValues = MySections(SectionName)
                For Each CurSetting In CurSectionValues
                    MyValues.Add(CurSetting.Value)
                Next
            End If
            Return MyValues
        End Get
    End Property

    Public ReadOnly Property AllSectionNames As Collection
        '
        ' Returns the full list of sections in the Settings Manager
        '
        Get
            ' The names are copied into a new keyed collection, so callers can change the result
            ' without touching the manager's own list.
            Dim MyValues As New Collection
            Dim MyString As String

            For Each MyString In MySectionNames
                MyValues.Add(MyString, MyString)
            Next
            Return MyValues
        End Get
    End Property

    '
    ' Public Properties
    '
    Public Property IntegerValue(ByVal PropertyName As String) As Integer
        '
        ' Returns the requested property
        ' If the property isn't found, returns default or zero if no default.
        '
        Get
            ' Both the current section and the name must be non-empty; otherwise the getter ends
            ' without a Return and yields Integer's default 0.
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Return IntegerValue(CurSectionName, PropertyName)
            End If
        End Get
        Set(value As Integer)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                ' Writes go through the two-argument setter, which creates the section and entry
                ' when missing.
                Me.IntegerValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    Public Property UnsignedLongValue(ByVal PropertyName As String) As ULong
        '
        ' Returns the requested parameter
        ' If the parameter isn't found, returns the default or zero
        '
        Get
            ' With no current section or an empty name the getter falls through and yields 0UL.
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Return UnsignedLongValue(CurSectionName, PropertyName)
            End If
        End Get
        Set(value As ULong)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Me.UnsignedLongValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    Public Property SingleValue(ByVal PropertyName As String) As Single
        '
        ' Returns the requested parameter
        ' If the propery isn't found, returns the default or zero
        '
        Get
            ' Falls through to 0.0 when no current section is chosen or the name is empty.
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Return SingleValue(CurSectionName, PropertyName)
            End If
        End Get
        Set(value As Single)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Me.SingleValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    Public Property StringValue(ByVal PropertyName As String) As String
        '
        ' Returns the requested parameter
        ' If the propery isn't found, returns the default or empty string
        '
        Get
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Return StringValue(CurSectionName, PropertyName)
            End If
            ' Empty string when no current section is chosen or the name is empty.
            Return ""
        End Get
        Set(value As String)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Me.StringValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    Public Property PointValue(ByVal PropertyName As String) As Point
        '
        ' Returns the requested parameter
        '
        Get
            ' Point (0, 0) is the result when no current section is chosen; the two-argument
            ' getter also returns it for a missing entry.
            Dim TempPoint As New Point(0, 0)
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Return PointValue(CurSectionName, PropertyName)
            End If
            Return TempPoint
        End Get
        Set(value As Point)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Me.PointValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    Public Property SizeValue(ByVal PropertyName As String) As Size
        '
        ' Returns the requested parameter
        '
        Get
            ' Size (0, 0) is the result when no current section is chosen; the two-argument getter
            ' uses the same fallback for a missing entry.
            Dim TempSize As New Size(0, 0)
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Return SizeValue(CurSectionName, PropertyName)
            End If

            Return TempSize
        End Get
        Set(value As Size)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Me.SizeValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    Public Property ColorValue(ByVal PropertyName As String) As Color
        '
        ' Returns the requested parameter
        '
        Get
            Dim TempColor As New Color
            ' Black is returned when no current section is chosen; the two-argument getter also
            ' falls back to Black.
            TempColor = Color.Black
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Return ColorValue(CurSectionName, PropertyName)
            End If

            Return TempColor
        End Get
        Set(value As Color)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Me.ColorValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    Public Property FontValue(ByVal PropertyName As String) As Font
        '
        ' Returns the requested parameter
        '
        Get
            Dim TempFont As Font
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Return FontValue(CurSectionName, PropertyName)
            End If

            ' Each fallback call creates a new 12-point Times New Roman Font object.
            TempFont = New Font("Times New Roman", 12.0)
            Return TempFont
        End Get
        Set(value As Font)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Me.FontValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    Public Property BooleanValue(ByVal PropertyName As String) As Boolean
        '
        ' Returns the requested parameter
        '
        Get
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                ' False is passed as the default, so a missing entry reads as False; with no
                ' current section the getter falls through to False as well.
                Return BooleanValue(CurSectionName, PropertyName, False)
            End If
        End Get
        Set(value As Boolean)
            'set/add
            If Not CurSectionName = "" AndAlso Not PropertyName = "" Then
                Me.BooleanValue(CurSectionName, PropertyName) = value
            End If
        End Set
    End Property

    '
    ' Returns the requested parameter
    ' If the parameter isn't found, returns the default or zero
    '
    Public Property IntegerValue(ByVal SectionName As String, ByVal PropertyName As String, _
Optional ByVal DefaultValue As Integer = 0) As Integer
        Get
            ' Starts from DefaultValue, which is returned for empty names, an unknown section or
            ' property, or stored text that does not convert.
            Dim ReturnValue As Integer = DefaultValue

            If SectionName = "" OrElse PropertyName = "" Then
                Return ReturnValue
            End If

            If MySections.Contains(SectionName) Then
                ' CurSection is repointed to the section read, while CurSectionName is left
                ' unchanged.
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    Try
                        ' Value is text, and the implicit String-to-Integer conversion throws on
                        ' text such as 'abc', which the Catch turns into DefaultValue; '42' gives
                        ' 42.
                        ReturnValue = CurProperty.Value
                    Catch ex As Exception
                        ReturnValue = DefaultValue
                    End Try
                End If
            End If
            Return ReturnValue
        End Get
        Set(value As Integer)
            ' Empty names are ignored silently; the optional DefaultValue plays no part in a
            ' write.
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                CurSectionName = SectionName
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            ' A missing entry is added under the property name. An existing one is updated in
            ' place, keeping its position and any inline comment text from Load.
            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            ' Stored as decimal text with its type tag, e.g. -5 becomes '-5'. Section and Name are
            ' set on every write so a freshly created entry is complete.
            CurProperty.Value = value.ToString
            CurProperty.Type = SettingTypes.IntegerType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set

    End Property

    '
    ' Returns the requested parameter
    ' If the parameter isn't found, returns the default or zero
    '
    Public Property UnsignedLongValue(ByVal SectionName As String, ByVal PropertyName As String, _
Optional ByVal DefaultValue As ULong = 0UL) As ULong
        Get
            Dim ReturnValue As ULong = DefaultValue

            If SectionName = "" OrElse PropertyName = "" Then
                Return ReturnValue
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    Try
                        ' Negative or non-numeric text throws when converted to ULong and yields
                        ' DefaultValue; '18' gives 18.
                        ReturnValue = CurProperty.Value
                    Catch ex As Exception
                        ReturnValue = DefaultValue
                    End Try
                End If
            End If

            Return ReturnValue
        End Get
        Set(value As ULong)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                CurSectionName = SectionName
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            CurProperty.Value = value.ToString
            CurProperty.Type = SettingTypes.UnsignedLongType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property

    '
    ' Returns the requested parameter
    ' If the parameter isn't found, returns the default or zero
    '
    Public Property SingleValue(ByVal SectionName As String, ByVal PropertyName As String, _
Optional ByVal DefaultValue As Single = 0.0F) As Single
        Get
            Dim ReturnValue As Single = DefaultValue

            If SectionName = "" OrElse PropertyName = "" Then
                Return ReturnValue
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    Try
                        ' Text converts to Single through the implicit conversion; a failure falls
                        ' back to DefaultValue.
                        ReturnValue = CurProperty.Value
                    Catch ex As Exception
                        ReturnValue = DefaultValue
                    End Try
                End If
            End If
            Return ReturnValue
        End Get
        Set(value As Single)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                CurSectionName = SectionName
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            CurProperty.Value = value.ToString
            CurProperty.Type = SettingTypes.SingleType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property

    '
    ' Returns the requested parameter
    ' If the parameter isn't found, returns the default or empty string
    '
    Public Property StringValue(ByVal SectionName As String, ByVal PropertyName As String, _
Optional ByVal DefaultValue As String = "") As String
        Get
            Dim ReturnValue As String = DefaultValue

            If SectionName = "" OrElse PropertyName = "" Then
                Return ReturnValue
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    ' No conversion takes place. The value comes back as Load trimmed it, with any
                    ' inline comment cut off.
                    ReturnValue = CurProperty.Value
                End If
            End If
            Return ReturnValue

        End Get
        Set(value As String)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                ' Unlike the numeric setters, a section created here does not become the current
                ' section.
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            ' Stored verbatim. After Save and Load a value loses leading and trailing spaces, and
            ' anything from its first '// ' onward, because Load trims and cuts there.
            CurProperty.Value = value
            CurProperty.Type = SettingTypes.StringType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property


    Public Property PointValue(ByVal SectionName As String, ByVal PropertyName As String) As Point
        '
        ' Returns the requested parameter
        ' If the parameter isn't found, returns the default or zero
        '
        Get
            Dim TempPoint As New Point(0, 0)
            If SectionName = "" OrElse PropertyName = "" Then
                Return TempPoint
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    ' PointFromString parses '{X=..,Y=..}' text; malformed text gives (0, 0).
                    TempPoint = PointFromString(CurProperty.Value)
                End If
            End If
            Return TempPoint

        End Get
        Set(value As Point)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            ' Point.ToString yields the '{X=10,Y=20}' form that PointFromString reads back.
            CurProperty.Value = value.ToString
            CurProperty.Type = SettingTypes.PointType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property

    Public Property SizeValue(ByVal SectionName As String, ByVal PropertyName As String) As Size
        '
        ' Return the requested parameter
        ' If the parameter isn't found, return the default or zero
        '
        Get
            Dim TempSize As New Size(0, 0)
            If SectionName = "" OrElse PropertyName = "" Then
                Return TempSize
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    ' SizeFromString parses '{Width=..,Height=..}' text; malformed text gives (0,
                    ' 0).
                    TempSize = SizeFromString(CurProperty.Value)
                End If
            End If
            Return TempSize

        End Get
        Set(value As Size)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            ' Size.ToString yields '{Width=3, Height=4}', which SizeFromString reads back.
            CurProperty.Value = value.ToString
            CurProperty.Type = SettingTypes.SizeType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property

    Public Property ColorValue(ByVal SectionName As String, ByVal PropertyName As String) As Color
        '
        ' Returns the requested parameter
        ' If the parameter isn't found, returns the default or zero
        '
        Get
            Dim TempColor As New Color
            TempColor = Color.Black
            If SectionName = "" OrElse PropertyName = "" Then
                Return TempColor
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    ' ColorFromString also returns Black for text lacking the bracketed part.
                    TempColor = ColorFromString(CurProperty.Value)
                End If
            End If
            Return TempColor

        End Get
        Set(value As Color)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            ' GetColorToHexOrName's result is wrapped in 'Color [...]' so that ColorFromString
            ' finds the bracketed part when reading.
            CurProperty.Value = "Color [" & GetColorToHexOrName(value) & "]"
            CurProperty.Type = SettingTypes.ColorType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property

    Public Property ColorValue(ByVal SectionName As String, ByVal PropertyName As String, _
ByVal DefaultValue As Color) As Color
        '
        ' Returns the requested parameter
        ' If the parameter isn't found, returns the default or zero
        '
        Get
            ' Same as the two-argument getter except that an absent entry or empty name gives the
            ' caller's DefaultValue instead of Black.
            Dim TempColor As Color = DefaultValue

            If SectionName = "" OrElse PropertyName = "" Then
                Return TempColor
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    TempColor = ColorFromString(CurProperty.Value)
                End If
            End If
            Return TempColor
        End Get
        Set(value As Color)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            ' Stores Color.ToString, which is 'Color [Red]' for named colours and 'Color [A=..,
            ' R=.., G=.., B=..]' otherwise. Both forms parse in ColorFromString. This differs from
            ' the two-argument setter's text.
            CurProperty.Value = value.ToString
            CurProperty.Type = SettingTypes.ColorType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property

    Public Property FontValue(ByVal SectionName As String, ByVal PropertyName As String) As Font
        '
        ' Returns the requested parameter
        '
        Get
            ' A new 12-point Times New Roman font is created only when no stored value is
            ' returned.
            Dim TempFont As Font
            If SectionName = "" OrElse PropertyName = "" Then
                Return New Font("Times New Roman", 12.0)
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    ' ReturnFontFromInfoString turns the stored text back into a Font; it pairs
                    ' with ReturnFontInfoString, which the setters use.
                    TempFont = ReturnFontFromInfoString(CurProperty.Value)
                    Return TempFont
                End If
            End If
            TempFont = New Font("Times New Roman", 12.0)
            Return TempFont

        End Get
        Set(value As Font)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            ' Stores the text from ReturnFontInfoString rather than Font.ToString, so reading
            ' relies on ReturnFontFromInfoString accepting that text.
            CurProperty.Value = ReturnFontInfoString(value)
            CurProperty.Type = SettingTypes.FontType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property

    Public Property FontValue(ByVal SectionName As String, ByVal PropertyName As String, _
ByVal DefaultValue As Font) As Font
        '
        ' Returns the requested parameter
        ' If the parameter isn't found, returns the default or zero
        '
        Get
            Dim TempFont As Font = DefaultValue
            If SectionName = "" OrElse PropertyName = "" Then
                Return TempFont
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    ' A stored entry replaces the default. The caller's DefaultValue object itself
                    ' is returned only when the entry is absent.
                    TempFont = ReturnFontFromInfoString(CurProperty.Value)
                End If
            End If
            Return TempFont

        End Get
        Set(value As Font)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If

            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            CurProperty.Value = ReturnFontInfoString(value)
            CurProperty.Type = SettingTypes.FontType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property

    Public Property BooleanValue(ByVal SectionName As String, ByVal PropertyName As String, _
Optional ByVal DefaultValue As Boolean = False) As Boolean
        '
        ' Returns the requested parameter
        ' If the parameter isn't found, returns the default or zero
        '
        Get
            ' DefaultValue applies only to empty names or a missing entry.
            Dim ReturnValue As Boolean = DefaultValue
            If SectionName = "" OrElse PropertyName = "" Then
                Return ReturnValue
            End If

            If MySections.Contains(SectionName) Then
                CurSection = MySections(SectionName)
                If CurSection.Contains(PropertyName) Then
                    CurProperty = CurSection(PropertyName)
                    ' Only 'true' in any letter case reads as True. Any other stored text, such as
                    ' 'yes' or '1', reads as False rather than as DefaultValue.
                    If CurProperty.Value.ToLower = "true" Then
                        ReturnValue = True
                    Else
                        ReturnValue = False
                    End If
                End If
            End If
            Return ReturnValue
        End Get
        Set(value As Boolean)
            If SectionName = "" OrElse PropertyName = "" Then
                Exit Property
            End If

            'set/add
            If Not MySections.Contains(SectionName) Then
                CurSection = New Collection
                MySections.Add(CurSection, SectionName)
                MySectionNames.Add(SectionName, SectionName)
            Else
                CurSection = MySections(SectionName)
            End If
            If Not CurSection.Contains(PropertyName) Then
                CurProperty = New CSetting
                CurSection.Add(CurProperty, PropertyName)
            Else
                CurProperty = CurSection(PropertyName)
            End If
            ' Writes 'True' or 'False', which the getter reads back case-insensitively.
            If value Then
                CurProperty.Value = "True"
            Else
                CurProperty.Value = "False"
            End If
            CurProperty.Type = SettingTypes.BooleanType
            CurProperty.Section = SectionName
            CurProperty.Name = PropertyName
        End Set
    End Property
#End Region

#Region "ToString"
    ''' <summary>
    ''' Maps each listed SettingTypes member to a lowercase word; any other value gives 'unknown'.
    ''' </summary>
    Private Function TypeToString(ByVal TypeValue As SettingTypes) As String
        Select Case TypeValue
            Case SettingTypes.FontType : Return "font"
            Case SettingTypes.ColorType : Return "color"
            Case SettingTypes.IntegerType : Return "integer"
            Case SettingTypes.UnsignedLongType : Return "ulong"
            Case SettingTypes.SingleType : Return "single"
            Case SettingTypes.PointType : Return "point"
            Case SettingTypes.SizeType : Return "size"
            Case SettingTypes.StringType : Return "string"
            Case SettingTypes.BooleanType : Return "boolean"
            Case SettingTypes.CommentType : Return "comment"

            Case Else : Return "unknown"
        End Select
    End Function

    ''' <summary>
    ''' Sections appear in MySectionNames order, each as a blank line, the '[name]' header, then one
    ''' line per entry in insertion order. Comment entries print their stored line. Other entries
    ''' print 'name = value', followed by the inline comment when one exists.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim NewBuffer As New System.Text.StringBuilder
        '
        ' Converts the Settings Manager object a string representation
        ' Each line is formatted as "name=value"
        '
        Dim TempString As String
        Dim CurSetting As CSetting
        Dim MySection As String
        For Each TempString In MySectionNames
            NewBuffer.Append(vbCrLf)
            NewBuffer.Append("[" & TempString & "]" & vbCrLf)
            ' MySections is looked up by name here, so the order comes from MySectionNames.
            For Each CurSetting In MySections(TempString)
                If CurSetting.Type = SettingTypes.CommentType Then
                    NewBuffer.Append(CurSetting.CommentText & vbCrLf)
                Else
                    MySection = CurSetting.Name & " = " & CurSetting.Value.ToString
                    If Not CurSetting.CommentText = "" Then
                        ' Example: 'Width = 12' with the comment '// pixels' is padded with spaces
                        ' to 60 characters, then a tab and '// pixels' follow, so inline comments
                        ' line up.
                        MySection = MySection.PadRight(60)
                    End If
                    NewBuffer.Append(MySection)
                    If Not CurSetting.CommentText = "" Then
                        NewBuffer.Append(vbTab & CurSetting.CommentText)
                    End If
                    NewBuffer.Append(vbCrLf)
                End If
            Next
        Next
        Return NewBuffer.ToString
    End Function
#End Region

#Region "Save and Load"
    ''' <summary>
    ''' Writes a fixed comment header, an index of each section's header line, and the ToString
    ''' body, overwriting the whole file.
    ''' </summary>
    Public Sub Save()
        '
        ' Saves hte current state of the Settings Manager.
        '
        Dim BaseLine As Integer
        Dim I As Integer
        ' Index 0 is unused; positions 1 to N match the 1-based collections.
        Dim SectionLines(MySectionNames.Count) As Integer
        Dim SectionValue As String
        ' Predicts the line of each '[name]' header. The fixed header is nine lines and the index
        ' adds one line per section. ToString puts a blank line before each header, so with N
        ' sections the first header falls on line N + 11.
        BaseLine = MySectionNames.Count + 10
        BaseLine = BaseLine + 1
        For I = 1 To MySectionNames.Count
            SectionLines(I) = BaseLine
            BaseLine = BaseLine + MySections(I).Count + 2
        Next

        '
        ' Create a new buffer
        '
        Dim NewBuffer As New System.Text.StringBuilder
        ' These nine header lines, blanks included, are what BaseLine assumes; adding or removing
        ' one shifts every index entry.
        NewBuffer.Append("// This is a managed settings file, please be careful if you edit it manually." & vbCrLf)
        NewBuffer.Append(vbCrLf)
        NewBuffer.Append("// Comments are slash-slash-space; other whitespace characters do not count." & vbCrLf)
        NewBuffer.Append("// Any comments you add outside of a section (such as this block) will be lost." & vbCrLf)
        NewBuffer.Append("// Comments you add may have their positioning adjusted." & vbCrLf)
        NewBuffer.Append("// Any empty sections will be removed." & vbCrLf)
        NewBuffer.Append(vbCrLf)
        NewBuffer.Append("// These sections may be found below:" & vbCrLf)
        NewBuffer.Append("// " & vbTab & "Line #" & vbTab & "Section" & vbCrLf)
        For I = 1 To MySectionNames.Count
            SectionValue = MySectionNames(I)
            NewBuffer.Append("// " & vbTab & SectionLines(I) & vbTab & SectionValue & vbCrLf)
        Next

        SectionValue = ToString()
        NewBuffer.Append(SectionValue)
        Try
            ' False overwrites rather than appends.
            My.Computer.FileSystem.WriteAllText(MySettingsFile, NewBuffer.ToString(), False)
        Catch ex As Exception
            ' Err.Number reflects the caught exception. VB's path-not-found code 76 is reported as
            ' a missing folder; anything else is reported with its message and stack trace.
            ' Failures go to Notify and are not rethrown.
            If Err.Number = 76 Then
                Notify("Couldn't save settings because the folder doesn't exist." & vbCrLf & vbCrLf & MySettingsFile, Priority.Red)
            Else
                Notify("SettingsManager.Save: " & Err.Number & ": " & ex.Message & vbCrLf & _
                       "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Red)
            End If
        End Try
    End Sub

    '
    ' Loads the settings from the specified file.
    ' Returns a blank object if the file isn't found.
    '
    Public Sub Load()
        ' Each call rebuilds the sections from scratch and discards unsaved changes.
        Dim CurFileContents As String
        Dim LineNum As Integer = 0
        Me.MySections = New Collection
        Me.MySectionNames = New Collection
        CurSectionName = ""
        ' CurSection is not reset, so 'name = value' lines before the first header go into a
        ' collection that is not part of the new MySections and are not kept.
        CurProperty = New CSetting
        Const MySplitChars As String = "="
        '
        ' Read the contents of the settings file
        '
        CurFileContents = My.Computer.FileSystem.ReadAllText(MySettingsFile)
        ' A blank or whitespace-only file leaves the manager empty. The constructor checks that
        ' the file exists before calling, since ReadAllText throws for a missing file.
        If String.IsNullOrWhiteSpace(CurFileContents) Then Exit Sub
        '
        ' Standardize the line endings
        '
        CurFileContents = Replace(CurFileContents, vbCrLf, vbLf)
        ' CRLF is folded first so it becomes one LF, not two; lone CR then becomes LF too, so any
        ' line-ending style splits the same way.
        CurFileContents = Replace(CurFileContents, vbCr, vbLf)
        '
        ' Split contents by lines
        '
        Dim Lines() As String
        LineNum = 0
        Lines = CurFileContents.Split(vbLf)
        Dim CurLine, CommentText As String
        For Each CurLine In Lines

            ' LineNum counts every physical line, blanks included; it serves only to make comment
            ' keys unique.
            LineNum = LineNum + 1
            '
            ' Ignore empty lines
            '
            If CurLine.Trim = "" Then Continue For

            '
            ' Check for a comment line
            If CurLine.StartsWith("// ") Then
                ' if there's a valid section name, then add this comment.
                If Not CurSectionName = "" Then
                    ' A comment counts only when '// ' starts the untrimmed line. An indented
                    ' comment falls through and, lacking '=', is skipped. Comments before the
                    ' first header are dropped.
                    CurProperty = New CSetting
                    CurProperty.Type = SettingTypes.CommentType
                    CurProperty.Name = CurLine
                    CurProperty.Section = CurSectionName
                    CurProperty.CommentText = CurLine
                    CurProperty.Value = ""
                    CurSection.Add(CurProperty, "Line" & LineNum & ":" & CurProperty.Name)
                End If
                Continue For
            End If

            'remove all leading and trailing whitespace
            CurLine = CurLine.Trim

            '
            ' Check for a new section
            '
            If CurLine.StartsWith("[") Then
                ' '[ General ]' becomes 'General'. A line starting with '[' but lacking the
                ' closing ']' is skipped, and the previous section stays current.
                If CurLine.EndsWith("]") Then
                    CurSectionName = CurLine.Substring(1, Len(CurLine) - 2).Trim
                    ' A repeated header reopens the existing section, so entries from both places
                    ' merge.
                    If MySections.Contains(CurSectionName) Then
                        CurSection = MySections(CurSectionName)
                    Else
                        CurSection = New Collection
                        MySections.Add(CurSection, CurSectionName)
                        MySectionNames.Add(CurSectionName, CurSectionName)
                    End If
                End If
                Continue For
            End If

            '
            ' Extract the Name.Value pair
            '
            Dim SplitCount As Integer
            ' InStr is 1-based and finds the first '=', so any later '=' belongs to the value. In
            ' 'Width = 12' it returns 7, giving the name 'Width' and the value '12'. A line with
            ' no '=' is ignored.
            SplitCount = InStr(CurLine, MySplitChars)

            If SplitCount <= 0 Then Continue For

            CurProperty = New CSetting

            CurProperty.Name = CurLine.Substring(0, SplitCount - 1).Trim
            CurProperty.Section = CurSectionName
            ' The 1-based position of '=' is also the 0-based index of the character after it, so
            ' Substring starts just past the '='.
            Dim ValueString As String = CurLine.Substring(SplitCount).Trim
            CommentText = ""
            ' Get the property
            '
            SplitCount = InStr(ValueString, "// ")

            ' An inline comment starts at the first '// ' in the value. '12   // pixels' gives
            ' position 6, the comment '// pixels' and the value '12'. A '//' not followed by a
            ' space stays in the value.
            If SplitCount > 0 Then
                CommentText = ValueString.Substring(SplitCount - 1).TrimEnd()
                CurProperty.CommentText = CommentText
                ValueString = ValueString.Substring(0, SplitCount - 1).Trim
            End If
            CurProperty.Value = ValueString

            ' Every loaded entry is tagged as a string. Typed getters convert the text when read,
            ' and a typed setter retags the entry.
            CurProperty.Type = SettingTypes.StringType
            '
            ' Add the entry to the Settings Manager object
            '
            If Not CurSection.Contains(CurProperty.Name) Then
                ' The first occurrence of a name in a section wins; later duplicates are dropped
                ' and vanish on the next Save.
                CurSection.Add(CurProperty, CurProperty.Name)
            End If
        Next
        ' now check for sections with no entries.
        For Each CurLine In MySectionNames
            ' Sections with no entries are removed from both collections. Comments count as
            ' entries, so a section holding only comments survives.
            If MySections(CurLine).count = 0 Then
                MySections.Remove(CurLine)
                MySectionNames.Remove(CurLine)
            End If
        Next
    End Sub
#End Region

#Region "Conversion Functions"

    Private Function ColorFromString(ByVal ColorString As String) As Color
        '
        ' Used when reading the file contexts.
        ' We expect the string to be in this format:
        '       Color [A=##, R=##, G=##, B=##]
        '       where ##: 
        '               A    Transparency value nothing = did not specify
        '               R    red value from 0 to 255
        '               G    green value from 0 to 255
        '               B    blue value from 0 to 255
        '
        ' Returns black if the format is invalid.
        '
        Dim OriginalString As String = ColorString
        ' Takes the text between the first '[' and the following ']'. 'Color [A=255, R=10, G=20,
        ' B=30]' gives 'A=255, R=10, G=20, B=30'. A missing '[' or ']' gives Black.
        Dim I As Integer = InStr(ColorString, "[")
        If I <= 0 Then
            Return Color.Black
        End If
        ' The 1-based position used as a 0-based start skips the '[' itself.
        ColorString = ColorString.Substring(I).Trim

        I = InStr(ColorString, "]")
        If I <= 0 Then
            Return Color.Black
        End If

        ColorString = ColorString.Substring(0, I - 1).Trim
        Dim TempColor As New Color

        ' The uppercase 'A=' prefix, as Color.ToString writes for unnamed colours, selects
        ' component parsing. Any other text, such as 'Red', goes to GetColor.
        If ColorString.StartsWith("A=") Then
            Dim Colors() As String
            '
            ' Parse each color value
            '
            Colors = ColorString.Split(",")
            For I = 0 To UBound(Colors)
                Colors(I) = Colors(I).Trim.ToLower
            Next

            Dim Alpha, Red, Green, Blue As Integer
            ' Parts match by their lowercase two-letter prefix in any order. An absent part stays
            ' 0, and Val reads leading digits, so 'r=12x' gives 12.
            For I = 0 To UBound(Colors)
                Select Case Left(Colors(I), 2)
                    Case "a=" : Alpha = Val(Colors(I).Substring(2))
                    Case "r=" : Red = Val(Colors(I).Substring(2))
                    Case "g=" : Green = Val(Colors(I).Substring(2))
                    Case "b=" : Blue = Val(Colors(I).Substring(2))
                End Select
            Next

            ' Example: the text above gives FromArgb(255, 10, 20, 30). Color.FromArgb throws for a
            ' component outside 0 to 255.
            TempColor = Color.FromArgb(Alpha, Red, Green, Blue)
        Else
            TempColor = GetColor(ColorString)
        End If
        Return TempColor
    End Function

    Private Function SizeFromString(ByVal SizeString As String) As Size
        '
        ' Converts a string in the form of {Width=##, Height=##}
        ' or {X=##, Y=##} into a size
        '

        Dim ReturnValue As New Size(0, 0)
        ' The text must start with '{' and end with '}'; otherwise the result is Size(0, 0).
        If Not (SizeString.StartsWith("{") AndAlso SizeString.EndsWith("}")) Then Return ReturnValue
        '
        ' Get the list of pairs
        '
        SizeString = SizeString.Substring(1, Len(SizeString) - 2).Trim
        Dim CoordinateList() As String
        Dim Pair() As String
        Dim I, J As Integer
        CoordinateList = SizeString.Split(",")
        For I = 0 To UBound(CoordinateList) : CoordinateList(I) = CoordinateList(I).Trim : Next
        ' Exactly two comma-separated parts are required, and each must split on '=' into exactly
        ' two pieces; otherwise the result is Size(0, 0).
        If CoordinateList.Count <> 2 Then
            Return ReturnValue
        End If
        Dim HasX As Boolean = False
        Dim HasY As Boolean = False
        Dim HasWidth As Boolean = False
        Dim HasHeight As Boolean = False
        Dim X, Y, Width, Height As Integer
        X = 0 : Y = 0 : Width = 0 : Height = 0
        For I = 0 To UBound(CoordinateList)
            Pair = CoordinateList(I).Split("=")
            For J = 0 To UBound(Pair) : Pair(J) = Pair(J).Trim : Next
            If Pair.Count <> 2 Then
                Return ReturnValue
            End If
            ' Names match without case and unknown names are ignored; Val turns a non-numeric
            ' value into 0.
            Select Case Pair(0).Trim.ToLower
                Case "x" : X = Val(Pair(1)) : HasX = True
                Case "y" : Y = Val(Pair(1)) : HasY = True
                Case "width" : Width = Val(Pair(1)) : HasWidth = True
                Case "height" : Height = Val(Pair(1)) : HasHeight = True
            End Select
        Next
        ' Width and Height win over X and Y when both pairs are present. '{X=3, Y=4}' becomes
        ' Size(3, 4) through the Point-to-Size constructor. A mix such as '{X=3, Height=4}' sets
        ' neither pair and gives Size(0, 0).
        If HasWidth AndAlso HasHeight Then
            ReturnValue = New Size(Width, Height)
        ElseIf HasX AndAlso HasY Then
            ReturnValue = New Size(New Point(X, Y))
        End If
        Return ReturnValue


    End Function
    ''' <summary>
    ''' Parses Points by the same brace, two-part and name rules as SizeFromString.
    ''' </summary>
    Private Function PointFromString(ByVal PointString As String) As Point
        '
        ' Converts a string in the form of {X=##, Y=##}
        ' or {Width=##, Height=##} into a point
        '
        Dim ReturnValue As New Point(0, 0)
        If Not (PointString.StartsWith("{") AndAlso PointString.EndsWith("}")) Then Return ReturnValue
        '
        ' Get the list of pairs
        '
        PointString = PointString.Substring(1, Len(PointString) - 2).Trim
        Dim CoordinateList() As String
        Dim Pair() As String
        Dim I, J As Integer
        CoordinateList = PointString.Split(",")
        '
        For I = 0 To UBound(CoordinateList) : CoordinateList(I) = CoordinateList(I).Trim : Next
        If CoordinateList.Count <> 2 Then
            Return ReturnValue
        End If
        Dim HasX As Boolean = False
        Dim HasY As Boolean = False
        Dim HasWidth As Boolean = False
        Dim HasHeight As Boolean = False
        Dim X, Y, Width, Height As Integer
        X = 0 : Y = 0 : Width = 0 : Height = 0
        For I = 0 To UBound(CoordinateList)
            Pair = CoordinateList(I).Split("=")
            For J = 0 To UBound(Pair) : Pair(J) = Pair(J).Trim : Next
            If Pair.Count <> 2 Then
                Return ReturnValue
            End If
            Select Case Pair(0).Trim.ToLower
                Case "x" : X = Val(Pair(1)) : HasX = True
                Case "y" : Y = Val(Pair(1)) : HasY = True
                Case "width" : Width = Val(Pair(1)) : HasWidth = True
                Case "height" : Height = Val(Pair(1)) : HasHeight = True
            End Select
        Next
        ' '{Width=5, Height=7}' becomes Point(5, 7), with Width as X and Height as Y.
        If HasWidth AndAlso HasHeight Then
            ReturnValue = New Point(Width, Height)
        ElseIf HasX AndAlso HasY Then
            ReturnValue = New Point(X, Y)
        End If
        Return ReturnValue
    End Function
#End Region

#Region "Find and Delete"

    ''' <summary>
    ''' Removes a section and all its entries from both collections; an empty or unknown name does
    ''' nothing.
    ''' </summary>
    Public Sub DeleteSection(ByVal SectionName As String)
        If SectionName = "" Then Exit Sub

        If MySections.Contains(SectionName) Then
            ' Clearing the current section stops the single-argument setters from writing into the
            ' removed collection until another section is chosen.
            If CurSectionName = SectionName Then
                CurSectionName = ""
                CurSection = New Collection
            End If
            MySections.Remove(SectionName)
            MySectionNames.Remove(SectionName)
        End If

    End Sub

    ''' <summary>
    ''' Removes one entry by its key; a missing section or name is ignored. Comment entries are
    ''' keyed 'Line&lt;n&gt;:&lt;text&gt;', so they are removed only by that key.
    ''' </summary>
    Public Sub DeleteProperty(ByVal SectionName As String, ByVal PropertyName As String)
        If SectionName = "" Then Exit Sub

        If MySections.Contains(SectionName) Then
            ' Like the lookups, this repoints CurSection to the section it touches.
            CurSection = MySections(SectionName)
            If CurSection.Contains(PropertyName) Then
                CurSection.Remove(PropertyName)
            End If
        End If
    End Sub
#End Region

End Class
