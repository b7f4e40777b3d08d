Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' The colours every box has: body, border, header, title and subtitle, and the sort order marker
''' it shows. BoxSettingsForm and BoxSettingsTraits add their own on top; stored under Name (with
''' ":" and the profile when one is given).
''' </summary>
Public Class BoxSettingsBasic

    ''' <summary>
    ''' Members take the values 0 to 5 in declaration order. SaveSettings stores that number, so
    ''' inserting or reordering members would change what settings saved earlier read back as.
    ''' </summary>
    Public Enum SortOrderMarkerType
        None
        Gray
        Yellow
        Red
        Up
        Down
    End Enum

    ''' <summary>
    ''' This is the first part of every settings key and is what ToString returns. Two instances
    ''' with the same Name and profile read and write the same stored values.
    ''' </summary>
    Public Property Name As String = ""

    ''' <summary>
    ''' The Description and Category attributes give each property its help text and group in a
    ''' PropertyGrid. The initializers are the defaults that stay in place when ReadSettings finds
    ''' nothing stored.
    ''' </summary>
    <Description("The background/fill color."), Category("Box")> Public Property BackColor As Color = Color.White
    <Description("The foreground/text color."), Category("Box")> Public Property ForeColor As Color = Color.Black
    <Description("The color of the border around the edges."), Category("Box")> Public Property BorderColor As Color = Color.Gray
    <Description("The background/fill color of the header."), Category("Header")> Public Property HeaderBackColor As Color = Color.Gray
    <Description("The foreground/text color of the header."), Category("Header")> Public Property HeaderForeColor As Color = Color.White
    <Description("The color of the border around the header."), Category("Header")> Public Property HeaderBorderColor As Color = Color.White
    <Description("The background/fill color of the title."), Category("Title")> Public Property TitleBackColor As Color = Color.Transparent
    <Description("The foreground/text color of the title."), Category("Title")> Public Property TitleForeColor As Color = Color.White
    <Description("The color of the border around the title."), Category("Title")> Public Property TitleBorderColor As Color = Color.Transparent
    <Description("The background/fill color of the subtitle."), Category("SubTitle")> Public Property SubTitleBackColor As Color = Color.Transparent
    <Description("The foreground/text color of the subtitle."), Category("SubTitle")> Public Property SubTitleForeColor As Color = Color.White
    <Description("The color of the border around the subtitle."), Category("SubTitle")> Public Property SubTitleBorderColor As Color = Color.White
    ''' <summary>
    ''' The default of Gray is stored as the number 1, and Yellow would be 2.
    ''' </summary>
    <Description("The marker shown for a user sort order."), Category("Box")> Public Property SortOrderMarker As SortOrderMarkerType = SortOrderMarkerType.Gray

    ''' <summary>
    ''' Copies all twelve colours and the marker, but not Name, so the target keeps its own settings
    ''' key. This method is not overridable, so properties added by derived classes are not copied
    ''' by it.
    ''' </summary>
    Public Sub CopyTo(ByVal TargetCopy As BoxSettingsBasic)
        TargetCopy.BackColor = BackColor
        TargetCopy.ForeColor = ForeColor
        TargetCopy.BorderColor = BorderColor
        TargetCopy.HeaderBackColor = HeaderBackColor
        TargetCopy.HeaderForeColor = HeaderForeColor
        TargetCopy.HeaderBorderColor = HeaderBorderColor
        TargetCopy.TitleBackColor = TitleBackColor
        TargetCopy.TitleForeColor = TitleForeColor
        TargetCopy.TitleBorderColor = TitleBorderColor
        TargetCopy.SubTitleBackColor = SubTitleBackColor
        TargetCopy.SubTitleForeColor = SubTitleForeColor
        TargetCopy.SubTitleBorderColor = SubTitleBorderColor
        TargetCopy.SortOrderMarker = SortOrderMarker
    End Sub

    ''' <summary>
    ''' Colours go through ColorValue and the marker through IntegerValue. ReadSettings must use the
    ''' same value names and key for a saved box to load back.
    ''' </summary>
    Public Overridable Sub SaveSettings(ByVal UserSettings As SettingsManager, Optional ByVal ProfileName As String = "")
        Dim objectName As String = Name
        ' For example, a box named "Skills" saved with profile "Dark" is stored under
        ' "Skills:Dark", and with no profile under "Skills".
        If ProfileName <> "" Then objectName = objectName & ":" & ProfileName
        UserSettings.ColorValue(objectName, "BackColor") = BackColor
        UserSettings.ColorValue(objectName, "ForeColor") = ForeColor
        UserSettings.ColorValue(objectName, "BorderColor") = BorderColor
        UserSettings.ColorValue(objectName, "HeaderBackColor") = HeaderBackColor
        UserSettings.ColorValue(objectName, "HeaderForeColor") = HeaderForeColor
        UserSettings.ColorValue(objectName, "HeaderBorderColor") = HeaderBorderColor
        UserSettings.ColorValue(objectName, "TitleBackColor") = TitleBackColor
        UserSettings.ColorValue(objectName, "TitleForeColor") = TitleForeColor
        UserSettings.ColorValue(objectName, "TitleBorderColor") = TitleBorderColor
        UserSettings.ColorValue(objectName, "SubTitleBackColor") = SubTitleBackColor
        UserSettings.ColorValue(objectName, "SubTitleForeColor") = SubTitleForeColor
        UserSettings.ColorValue(objectName, "SubTitleBorderColor") = SubTitleBorderColor
        ' The enum is written as its number, so Red is saved as 3 and Down as 5.
        UserSettings.IntegerValue(objectName, "SortOrderMarker") = CInt(SortOrderMarker)
    End Sub

    ''' <summary>
    ''' A value missing from the settings keeps the current one.
    ''' </summary>
    Public Overridable Sub ReadSettings(ByVal UserSettings As SettingsManager, Optional ByVal ProfileName As String = "")
        ' The key is built exactly as in SaveSettings. Otherwise a profile's values would be
        ' written under one key and looked for under another.
        Dim objectName As String = Name
        If ProfileName <> "" Then objectName = objectName & ":" & ProfileName
        BackColor = UserSettings.ColorValue(objectName, "BackColor", BackColor)
        ForeColor = UserSettings.ColorValue(objectName, "ForeColor", ForeColor)
        BorderColor = UserSettings.ColorValue(objectName, "BorderColor", BorderColor)
        HeaderBackColor = UserSettings.ColorValue(objectName, "HeaderBackColor", HeaderBackColor)
        HeaderForeColor = UserSettings.ColorValue(objectName, "HeaderForeColor", HeaderForeColor)
        HeaderBorderColor = UserSettings.ColorValue(objectName, "HeaderBorderColor", HeaderBorderColor)
        TitleBackColor = UserSettings.ColorValue(objectName, "TitleBackColor", TitleBackColor)
        TitleForeColor = UserSettings.ColorValue(objectName, "TitleForeColor", TitleForeColor)
        TitleBorderColor = UserSettings.ColorValue(objectName, "TitleBorderColor", TitleBorderColor)
        SubTitleBackColor = UserSettings.ColorValue(objectName, "SubTitleBackColor", SubTitleBackColor)
        SubTitleForeColor = UserSettings.ColorValue(objectName, "SubTitleForeColor", SubTitleForeColor)
        SubTitleBorderColor = UserSettings.ColorValue(objectName, "SubTitleBorderColor", SubTitleBorderColor)
        ' CType does not check the stored number against the members. A stored 7 is kept as 7, and
        ' ListSettings then shows "7" rather than a member name.
        SortOrderMarker = CType(UserSettings.IntegerValue(objectName, "SortOrderMarker", CInt(SortOrderMarker)), SortOrderMarkerType)
    End Sub

    ''' <summary>
    ''' Builds one "Label: value" line per property, and every line, including the last, ends with
    ''' vbCrLf. It is overridable so derived settings can add their own lines.
    ''' </summary>
    Public Overridable Function ListSettings() As String
        Dim S As String = "Name: " & Name & vbCrLf
        S &= "BackColor: " & GetColorToHexOrName(BackColor) & vbCrLf
        S &= "ForeColor: " & GetColorToHexOrName(ForeColor) & vbCrLf
        S &= "BorderColor: " & GetColorToHexOrName(BorderColor) & vbCrLf
        S &= "HeaderBackColor: " & GetColorToHexOrName(HeaderBackColor) & vbCrLf
        S &= "HeaderForeColor: " & GetColorToHexOrName(HeaderForeColor) & vbCrLf
        S &= "HeaderBorderColor: " & GetColorToHexOrName(HeaderBorderColor) & vbCrLf
        S &= "TitleBackColor: " & GetColorToHexOrName(TitleBackColor) & vbCrLf
        S &= "TitleForeColor: " & GetColorToHexOrName(TitleForeColor) & vbCrLf
        S &= "TitleBorderColor: " & GetColorToHexOrName(TitleBorderColor) & vbCrLf
        S &= "SubTitleBackColor: " & GetColorToHexOrName(SubTitleBackColor) & vbCrLf
        S &= "SubTitleForeColor: " & GetColorToHexOrName(SubTitleForeColor) & vbCrLf
        S &= "SubTitleBorderColor: " & GetColorToHexOrName(SubTitleBorderColor) & vbCrLf
        ' Enum ToString gives the member name, for example "Gray", rather than the stored number.
        S &= "SortOrderMarker: " & SortOrderMarker.ToString & vbCrLf
        Return S
    End Function

    ''' <summary>
    ''' Any control or string conversion that shows this object shows its Name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
