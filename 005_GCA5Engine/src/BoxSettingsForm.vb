' Holds seventeen color settings for fields, alternate fields, prompts, alternate prompts, sub
' headers and workspace areas, layered on top of whatever BoxSettingsBasic keeps. CopyTo,
' SaveSettings, ReadSettings and ListSettings each call the base version first and then handle
' these colors in the same group order, so the base part is always processed before this one.
' SaveSettings and ReadSettings build the same section name from Me.Name and the optional profile
' and use the same key strings, which is what lets a saved color be read back. The Category and
' Description attributes from System.ComponentModel group and caption the properties in a property
' grid or any other designer that reads them.
Imports System.ComponentModel

''' <summary>
''' Adds only color state to the base settings; every property here is a plain backing-field wrapper
''' with no validation or change notification, so setting a color has no side effect until one of
''' the methods below copies, saves or lists it.
''' </summary>
Public Class BoxSettingsForm
    Inherits BoxSettingsBasic

    ' *** FIELD COLORS
    Private _FieldForeColor As System.Drawing.Color = Color.Black
    ''' <summary>
    ''' Both plain and alternate field colors share the "Fields" category, so a property grid shows
    ''' all six under one heading and tells them apart only by name and description.
    ''' </summary>
    <Category("Fields")> <Description("The foreground/text color of input fields.")> Public Property FieldForeColor As System.Drawing.Color
        Get
            Return _FieldForeColor
        End Get
        Set(value As System.Drawing.Color)
            _FieldForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Fields start as black text on white with a black border; the alternate fields below use the
    ''' same three defaults, so the two look identical until one of them is changed.
    ''' </summary>
    Private _FieldBackColor As System.Drawing.Color = Color.White
    <Category("Fields")> <Description("The background/fill color of input fields.")> Public Property FieldBackColor As System.Drawing.Color
        Get
            Return _FieldBackColor
        End Get
        Set(value As System.Drawing.Color)
            _FieldBackColor = value
        End Set
    End Property

    Private _FieldBorderColor As System.Drawing.Color = Color.Black
    <Category("Fields")> <Description("The color of the border around the edges of input fields.")> Public Property FieldBorderColor As System.Drawing.Color
        Get
            Return _FieldBorderColor
        End Get
        Set(value As System.Drawing.Color)
            _FieldBorderColor = value
        End Set
    End Property


    ' *** ALT FIELD COLORS
    Private _AltFieldForeColor As System.Drawing.Color = Color.Black
    ''' <summary>
    ''' Alternate field colors are separate values, not derived from the plain field colors, so
    ''' changing FieldForeColor leaves AltFieldForeColor untouched.
    ''' </summary>
    <Category("Fields")> <Description("The foreground/text color of alternate input fields.")> Public Property AltFieldForeColor As System.Drawing.Color
        Get
            Return _AltFieldForeColor
        End Get
        Set(value As System.Drawing.Color)
            _AltFieldForeColor = value
        End Set
    End Property

    Private _AltFieldBackColor As System.Drawing.Color = Color.White
    <Category("Fields")> <Description("The background/fill color of alternate input fields.")> Public Property AltFieldBackColor As System.Drawing.Color
        Get
            Return _AltFieldBackColor
        End Get
        Set(value As System.Drawing.Color)
            _AltFieldBackColor = value
        End Set
    End Property

    Private _AltFieldBorderColor As System.Drawing.Color = Color.Black
    <Category("Fields")> <Description("The color of the border around the edges of alternate input fields.")> Public Property AltFieldBorderColor As System.Drawing.Color
        Get
            Return _AltFieldBorderColor
        End Get
        Set(value As System.Drawing.Color)
            _AltFieldBorderColor = value
        End Set
    End Property


    ' *** PROMPT COLORS
    Private _PromptForeColor As System.Drawing.Color = Color.Black
    ''' <summary>
    ''' Prompt colors get their own "Prompts" category and, like fields, default to black on white
    ''' with a black border.
    ''' </summary>
    <Category("Prompts")> <Description("The foreground/text color of prompts.")> Public Property PromptForeColor As System.Drawing.Color
        Get
            Return _PromptForeColor
        End Get
        Set(value As System.Drawing.Color)
            _PromptForeColor = value
        End Set
    End Property

    Private _PromptBackColor As System.Drawing.Color = Color.White
    <Category("Prompts")> <Description("The background/fill color of prompts.")> Public Property PromptBackColor As System.Drawing.Color
        Get
            Return _PromptBackColor
        End Get
        Set(value As System.Drawing.Color)
            _PromptBackColor = value
        End Set
    End Property

    Private _PromptBorderColor As System.Drawing.Color = Color.Black
    <Category("Prompts")> <Description("The color of the border around the edges of prompts.")> Public Property PromptBorderColor As System.Drawing.Color
        Get
            Return _PromptBorderColor
        End Get
        Set(value As System.Drawing.Color)
            _PromptBorderColor = value
        End Set
    End Property


    ' *** ALT PROMPT COLORS
    Private _AltPromptForeColor As System.Drawing.Color = Color.Black
    ''' <summary>
    ''' Alternate prompt colors sit in the same "Prompts" category as the plain ones and are saved
    ''' and copied independently of them.
    ''' </summary>
    <Category("Prompts")> <Description("The foreground/text color of alternate prompts.")> Public Property AltPromptForeColor As System.Drawing.Color
        Get
            Return _AltPromptForeColor
        End Get
        Set(value As System.Drawing.Color)
            _AltPromptForeColor = value
        End Set
    End Property

    Private _AltPromptBackColor As System.Drawing.Color = Color.White
    <Category("Prompts")> <Description("The background/fill color of alternate prompts.")> Public Property AltPromptBackColor As System.Drawing.Color
        Get
            Return _AltPromptBackColor
        End Get
        Set(value As System.Drawing.Color)
            _AltPromptBackColor = value
        End Set
    End Property

    Private _AltPromptBorderColor As System.Drawing.Color = Color.Black
    <Category("Prompts")> <Description("The color of the border around the edges of alternate prompts.")> Public Property AltPromptBorderColor As System.Drawing.Color
        Get
            Return _AltPromptBorderColor
        End Get
        Set(value As System.Drawing.Color)
            _AltPromptBorderColor = value
        End Set
    End Property


    ' *** SECONDARY SUB HEADER COLORS
    Private _SubHeaderForeColor As System.Drawing.Color = Color.Black
    ''' <summary>
    ''' The sub header descriptions name no subject, so in a property grid the "SubHeader" category
    ''' heading is what tells the user which element these three colors belong to.
    ''' </summary>
    <Category("SubHeader")> <Description("The foreground/text color.")> Public Property SubHeaderForeColor As System.Drawing.Color
        Get
            Return _SubHeaderForeColor
        End Get
        Set(value As System.Drawing.Color)
            _SubHeaderForeColor = value
        End Set
    End Property

    Private _SubHeaderBackColor As System.Drawing.Color = Color.White
    <Category("SubHeader")> <Description("The background/fill color.")> Public Property SubHeaderBackColor As System.Drawing.Color
        Get
            Return _SubHeaderBackColor
        End Get
        Set(value As System.Drawing.Color)
            _SubHeaderBackColor = value
        End Set
    End Property

    Private _SubHeaderBorderColor As System.Drawing.Color = Color.Black
    <Category("SubHeader")> <Description("The color of the border around the edges.")> Public Property SubHeaderBorderColor As System.Drawing.Color
        Get
            Return _SubHeaderBorderColor
        End Get
        Set(value As System.Drawing.Color)
            _SubHeaderBorderColor = value
        End Set
    End Property


    ' *** WORKSPACE COLORS
    Private _WorkspaceBackColor As System.Drawing.Color = Color.WhiteSmoke
    ''' <summary>
    ''' Workspace colors have backgrounds only; there is no fore or border color for this group, so
    ''' the workspace group carries two values rather than three.
    ''' </summary>
    <Category("Workspace")> <Description("The background/fill color of workspace areas, such as the area behind the Unified boxes.")> Public Property WorkspaceBackColor As System.Drawing.Color
        Get
            Return _WorkspaceBackColor
        End Get
        Set(value As System.Drawing.Color)
            _WorkspaceBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Azure while the normal workspace default is WhiteSmoke, so the two states differ
    ''' visibly out of the box; setting both to the same color removes that visual cue.
    ''' </summary>
    Private _WorkspaceBackColorSpecial As System.Drawing.Color = Color.Azure
    <Category("Workspace")> <Description("The background/fill color of workspace areas in special circumstances, such as the area behind the Unified boxes when User Trait Ordering is in effect. This just allows for a different color to indicate something different is in effect.")> Public Property WorkspaceBackColorSpecial As System.Drawing.Color
        Get
            Return _WorkspaceBackColorSpecial
        End Get
        Set(value As System.Drawing.Color)
            _WorkspaceBackColorSpecial = value
        End Set
    End Property



    ''' <summary>
    ''' Declared Overloads with a BoxSettingsForm parameter, so it is chosen only when the
    ''' compile-time types allow it; a call made through a BoxSettingsBasic-typed variable or
    ''' argument resolves to the base CopyTo and leaves these colors uncopied. TargetCopy must be an
    ''' existing instance, since each line below assigns into it.
    ''' </summary>
    Public Overloads Sub CopyTo(ByVal TargetCopy As BoxSettingsForm)
        ' The base part is copied first, then the seventeen colors are overwritten on the target;
        ' System.Drawing.Color is a structure, so each assignment copies the value and later
        ' changes on either object do not affect the other.
        Call MyBase.CopyTo(TargetCopy)

        ' *** Field: Foreground, Background, Border 
        TargetCopy.FieldForeColor = Me.FieldForeColor
        TargetCopy.FieldBackColor = Me.FieldBackColor
        TargetCopy.FieldBorderColor = Me.FieldBorderColor

        ' *** Field Alt: Foreground, Background, Border 
        TargetCopy.AltFieldForeColor = Me.AltFieldForeColor
        TargetCopy.AltFieldBackColor = Me.AltFieldBackColor
        TargetCopy.AltFieldBorderColor = Me.AltFieldBorderColor

        ' *** Prompt: Foreground, Background, Border 
        TargetCopy.PromptForeColor = Me.PromptForeColor
        TargetCopy.PromptBackColor = Me.PromptBackColor
        TargetCopy.PromptBorderColor = Me.PromptBorderColor

        ' *** Prompt ALT: Foreground, Background, Border 
        TargetCopy.AltPromptForeColor = Me.AltPromptForeColor
        TargetCopy.AltPromptBackColor = Me.AltPromptBackColor
        TargetCopy.AltPromptBorderColor = Me.AltPromptBorderColor

        ' *** Sub Header: Foreground, Background, Border 
        TargetCopy.SubHeaderForeColor = Me.SubHeaderForeColor
        TargetCopy.SubHeaderBackColor = Me.SubHeaderBackColor
        TargetCopy.SubHeaderBorderColor = Me.SubHeaderBorderColor

        ' *** Workspace: Background 
        TargetCopy.WorkspaceBackColor = Me.WorkspaceBackColor
        ' Both workspace colors are copied, so the special background travels with the normal one
        ' when settings are duplicated.
        TargetCopy.WorkspaceBackColorSpecial = Me.WorkspaceBackColorSpecial
    End Sub


    ''' <summary>
    ''' Writes every color under one section name. For example, Name "Traits" with ProfileName
    ''' "Dark" gives the section "Traits:Dark", while an empty ProfileName gives just "Traits", so
    ''' profiles are kept apart only by that suffix.
    ''' </summary>
    Public Overrides Sub SaveSettings(ByVal UserSettings As SettingsManager, Optional ByVal ProfileName As String = "")
        Dim SubGroupName As String

        ' *** Prefix for Subgroup within INI File 
        SubGroupName = Me.Name
        ' This composition must stay identical to the one in ReadSettings; if the two drift apart,
        ' values are written under one section and looked up under another.
        If ProfileName <> "" Then SubGroupName = SubGroupName & ":" & ProfileName

        ' The base receives the same ProfileName so it can apply its own naming; only after it
        ' returns are the color keys written.
        Call MyBase.SaveSettings(UserSettings, ProfileName)

        ' *** Field: Foreground, Background, Border 
        UserSettings.ColorValue(SubGroupName, "FieldForeColor") = Me.FieldForeColor
        ' Key strings match the property names exactly and are repeated by hand in ReadSettings
        ' and ListSettings, so renaming a property means updating the key in all three places or
        ' old saved values stop being found.
        UserSettings.ColorValue(SubGroupName, "FieldBackColor") = Me.FieldBackColor
        UserSettings.ColorValue(SubGroupName, "FieldBorderColor") = Me.FieldBorderColor

        ' *** Field Alt: Foreground, Background, Border 
        UserSettings.ColorValue(SubGroupName, "AltFieldForeColor") = Me.AltFieldForeColor
        UserSettings.ColorValue(SubGroupName, "AltFieldBackColor") = Me.AltFieldBackColor
        UserSettings.ColorValue(SubGroupName, "AltFieldBorderColor") = Me.AltFieldBorderColor

        ' *** Prompt: Foreground, Background, Border 
        UserSettings.ColorValue(SubGroupName, "PromptForeColor") = Me.PromptForeColor
        UserSettings.ColorValue(SubGroupName, "PromptBackColor") = Me.PromptBackColor
        UserSettings.ColorValue(SubGroupName, "PromptBorderColor") = Me.PromptBorderColor

        ' *** Prompt ALT: Foreground, Background, Border 
        UserSettings.ColorValue(SubGroupName, "AltPromptForeColor") = Me.AltPromptForeColor
        UserSettings.ColorValue(SubGroupName, "AltPromptBackColor") = Me.AltPromptBackColor
        UserSettings.ColorValue(SubGroupName, "AltPromptBorderColor") = Me.AltPromptBorderColor

        ' *** Sub Header: Foreground, Background, Border 
        UserSettings.ColorValue(SubGroupName, "SubHeaderForeColor") = Me.SubHeaderForeColor
        UserSettings.ColorValue(SubGroupName, "SubHeaderBackColor") = Me.SubHeaderBackColor
        UserSettings.ColorValue(SubGroupName, "SubHeaderBorderColor") = Me.SubHeaderBorderColor

        ' *** Workspace: Background 
        UserSettings.ColorValue(SubGroupName, "WorkspaceBackColor") = Me.WorkspaceBackColor
        ' Both workspace backgrounds are saved, including the special one, so a profile restores
        ' the indicator color as well.
        UserSettings.ColorValue(SubGroupName, "WorkspaceBackColorSpecial") = Me.WorkspaceBackColorSpecial
    End Sub


    ''' <summary>
    ''' Mirrors SaveSettings key for key. Each ColorValue lookup is handed the property's current
    ''' value alongside the section and key, so what comes back starts from the field default or a
    ''' color set earlier instead of a fixed constant.
    ''' </summary>
    Public Overrides Sub ReadSettings(ByVal UserSettings As SettingsManager, Optional ByVal ProfileName As String = "")
        Dim SubGroupName As String

        ' *** Prefix for Subgroup within INI File 
        SubGroupName = Me.Name
        ' Must build the section exactly as SaveSettings does; with ProfileName "Dark" and Name
        ' "Traits" both sides use "Traits:Dark".
        If ProfileName <> "" Then SubGroupName = SubGroupName & ":" & ProfileName

        ' The base settings are read before the colors, keeping the same order as SaveSettings and
        ' CopyTo.
        Call MyBase.ReadSettings(UserSettings, ProfileName)

        ' *** Field: Foreground, Background, Border 
        Me.FieldForeColor = UserSettings.ColorValue(SubGroupName, "FieldForeColor", Me.FieldForeColor)
        ' Each property is assigned through its setter, so a color read here replaces whatever was
        ' set before the call.
        Me.FieldBackColor = UserSettings.ColorValue(SubGroupName, "FieldBackColor", Me.FieldBackColor)
        Me.FieldBorderColor = UserSettings.ColorValue(SubGroupName, "FieldBorderColor", Me.FieldBorderColor)

        ' *** Field Alt: Foreground, Background, Border 
        Me.AltFieldForeColor = UserSettings.ColorValue(SubGroupName, "AltFieldForeColor", Me.AltFieldForeColor)
        Me.AltFieldBackColor = UserSettings.ColorValue(SubGroupName, "AltFieldBackColor", Me.AltFieldBackColor)
        Me.AltFieldBorderColor = UserSettings.ColorValue(SubGroupName, "AltFieldBorderColor", Me.AltFieldBorderColor)

        ' *** Prompt: Foreground, Background, Border 
        Me.PromptForeColor = UserSettings.ColorValue(SubGroupName, "PromptForeColor", Me.PromptForeColor)
        Me.PromptBackColor = UserSettings.ColorValue(SubGroupName, "PromptBackColor", Me.PromptBackColor)
        Me.PromptBorderColor = UserSettings.ColorValue(SubGroupName, "PromptBorderColor", Me.PromptBorderColor)

        ' *** Prompt ALT: Foreground, Background, Border 
        Me.AltPromptForeColor = UserSettings.ColorValue(SubGroupName, "AltPromptForeColor", Me.AltPromptForeColor)
        Me.AltPromptBackColor = UserSettings.ColorValue(SubGroupName, "AltPromptBackColor", Me.AltPromptBackColor)
        Me.AltPromptBorderColor = UserSettings.ColorValue(SubGroupName, "AltPromptBorderColor", Me.AltPromptBorderColor)

        ' *** Sub Header: Foreground, Background, Border 
        Me.SubHeaderForeColor = UserSettings.ColorValue(SubGroupName, "SubHeaderForeColor", Me.SubHeaderForeColor)
        Me.SubHeaderBackColor = UserSettings.ColorValue(SubGroupName, "SubHeaderBackColor", Me.SubHeaderBackColor)
        Me.SubHeaderBorderColor = UserSettings.ColorValue(SubGroupName, "SubHeaderBorderColor", Me.SubHeaderBorderColor)

        ' *** Workspace: Background 
        Me.WorkspaceBackColor = UserSettings.ColorValue(SubGroupName, "WorkspaceBackColor", Me.WorkspaceBackColor)
        ' The last lookup; any key added to SaveSettings needs a matching line here or that color
        ' is saved but never restored.
        Me.WorkspaceBackColorSpecial = UserSettings.ColorValue(SubGroupName, "WorkspaceBackColorSpecial", Me.WorkspaceBackColorSpecial)
    End Sub


    ''' <summary>
    ''' Builds a text listing of all settings: the base text first, then one line per color in the
    ''' form "Key: value" ended by vbCrLf, with the value produced by GetColorToHexOrName.
    ''' </summary>
    Public Overrides Function ListSettings() As String
        Dim Result As String

        Result = ""

        ' This assignment replaces the empty string set just above, so Result starts as the base
        ' listing and the color lines are appended after it.
        Result = MyBase.ListSettings()

        ' *** Field: Foreground, Background, Border 
        Result = Result & "FieldForeColor: " & GetColorToHexOrName(Me.FieldForeColor) & vbCrLf
        Result = Result & "FieldBackColor: " & GetColorToHexOrName(Me.FieldBackColor) & vbCrLf
        Result = Result & "FieldBorderColor: " & GetColorToHexOrName(Me.FieldBorderColor) & vbCrLf

        ' *** Field Alt: Foreground, Background, Border 
        Result = Result & "AltFieldForeColor: " & GetColorToHexOrName(Me.AltFieldForeColor) & vbCrLf
        Result = Result & "AltFieldBackColor: " & GetColorToHexOrName(Me.AltFieldBackColor) & vbCrLf
        Result = Result & "AltFieldBorderColor: " & GetColorToHexOrName(Me.AltFieldBorderColor) & vbCrLf

        ' *** Prompt: Foreground, Background, Border 
        Result = Result & "PromptForeColor: " & GetColorToHexOrName(Me.PromptForeColor) & vbCrLf
        Result = Result & "PromptBackColor: " & GetColorToHexOrName(Me.PromptBackColor) & vbCrLf
        Result = Result & "PromptBorderColor: " & GetColorToHexOrName(Me.PromptBorderColor) & vbCrLf

        ' *** Prompt ALT: Foreground, Background, Border 
        Result = Result & "AltPromptForeColor: " & GetColorToHexOrName(Me.AltPromptForeColor) & vbCrLf
        Result = Result & "AltPromptBackColor: " & GetColorToHexOrName(Me.AltPromptBackColor) & vbCrLf
        Result = Result & "AltPromptBorderColor: " & GetColorToHexOrName(Me.AltPromptBorderColor) & vbCrLf

        ' *** Sub Header: Foreground, Background, Border 
        Result = Result & "SubHeaderForeColor: " & GetColorToHexOrName(Me.SubHeaderForeColor) & vbCrLf
        Result = Result & "SubHeaderBackColor: " & GetColorToHexOrName(Me.SubHeaderBackColor) & vbCrLf
        Result = Result & "SubHeaderBorderColor: " & GetColorToHexOrName(Me.SubHeaderBorderColor) & vbCrLf

        ' *** Workspace: Background 
        Result = Result & "WorkspaceBackColor: " & GetColorToHexOrName(Me.WorkspaceBackColor) & vbCrLf
        ' The special workspace color is listed last, ending the output with a vbCrLf after the
        ' final line.
        Result = Result & "WorkspaceBackColorSpecial: " & GetColorToHexOrName(Me.WorkspaceBackColorSpecial) & vbCrLf

        ' Returns seventeen color lines after the base text; with no colors changed, the field,
        ' prompt and sub header groups each list black, white, black and the workspace lines list
        ' WhiteSmoke and Azure, in whatever form GetColorToHexOrName gives them.
        Return Result
    End Function


End Class
