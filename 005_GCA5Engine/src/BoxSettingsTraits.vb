' Holds the colors used to draw traits in a box in each of their display states: normal,
' alternate, selected, recently changed, receiving a bonus and highlighted. The class extends
' BoxSettingsBasic, and each of CopyTo, SaveSettings, ReadSettings and ListSettings first hands
' off to the base class and then handles the same fifteen colors in the same order. Saved values
' are keyed by the object's Name, with ":" and the profile name appended when a profile is given,
' so a save and a later read must pass the same profile name to meet. Adding a color means
' touching all four methods.
Imports System.ComponentModel
Imports System.Drawing

Public Class BoxSettingsTraits
  Inherits BoxSettingsBasic

  ''' <summary>
  ''' Nothing to set up here; every color takes its default from its property initializer.
  ''' </summary>
  Public Sub New()

  End Sub


#Region " Traits Properties "

  ''' <summary>
  ''' The Description and Category attributes are read by property-grid style editors, which group
  ''' these three under "Traits".
  ''' </summary>
  <Description("The foreground/text color."),
  Category("Traits")>
  Public Property TraitForeColor As Color = Color.Black

  <Description("The background/fill color."),
  Category("Traits")>
  Public Property TraitBackColor As Color = Color.White

  <Description("The color of the border around the edges."),
  Category("Traits")>
  Public Property TraitBorderColor As Color = Color.Transparent

#Region " Alternate Color Traits "

  <Description("The foreground/text color of alternate traits."),
  Category("Traits")>
  Public Property AltTraitForeColor As Color = Color.Black

  <Description("The background/fill color of alternate traits."),
  Category("Traits")>
  Public Property AltTraitBackColor As Color = Color.WhiteSmoke

  <Description("The color of the border around the edges of alternate traits."),
  Category("Traits")>
  Public Property AltTraitBorderColor As Color = Color.Transparent

#End Region

#Region " Selected Traits "

  ''' <summary>
  ''' These defaults come from the operating system's highlight colors as they are when the object
  ''' is created, not fixed values.
  ''' </summary>
  <Description("The foreground/text color of selected traits."),
  Category("Traits")>
  Public Property SelectedTraitForeColor As Color = SystemColors.HighlightText

  <Description("The background/fill color of selected traits."),
  Category("Traits")>
  Public Property SelectedTraitBackColor As Color = SystemColors.Highlight

  <Description("The color of the border around the edges of selected traits."),
  Category("Traits")>
  Public Property SelectedTraitBorderColor As Color = Color.Transparent

#End Region

#Region " Special Traits "

  ''' <summary>
  ''' The attributes put these colors in their own "Special" group in a property editor, apart from
  ''' the "Traits" group.
  ''' </summary>
  <Description("The foreground/text color of recently changed traits."),
  Category("Special")>
  Public Property DirtyTraitForeColor As Color = Color.Black

  <Description("The background/fill color of recently changed traits."),
  Category("Special")>
  Public Property DirtyTraitBackColor As Color = Color.Orange

  <Description("The color of the border around the edges of recently changed traits."),
  Category("Special")>
  Public Property DirtyTraitBorderColor As Color = Color.DarkOrange

  <Description("The foreground/text color of traits receiving a bonus."),
  Category("Special")>
  Public Property BonusTraitForeColor As Color = Color.Black

  ''' <summary>
  ''' The property name is also used as the settings key and the listing label, so renaming it
  ''' changes what SaveSettings writes and what ReadSettings looks for.
  ''' </summary>
  <Description("The foreground/text color of highlighted traits receiving a bonus."),
  Category("Special")>
  Public Property BonusHightlightedTraitForeColor As Color = Color.Black

  <Description("The foreground/text color of highlighted traits."),
  Category("Special")>
  Public Property HightlightedTraitForeColor As Color = Color.Black

#End Region

#End Region

  ''' <summary>
  ''' Overloads hides the base CopyTo only by signature, so a call with a BoxSettingsTraits target
  ''' lands here, while a call typed as the base still copies only the base fields.
  ''' </summary>
  Public Overloads Sub CopyTo(ByVal TargetCopy As BoxSettingsTraits)

    ' first, call the base copy
    MyBase.CopyTo(TargetCopy)

    'now, this object's data
    TargetCopy.TraitForeColor = TraitForeColor
    TargetCopy.TraitBackColor = TraitBackColor
    TargetCopy.TraitBorderColor = TraitBorderColor
    TargetCopy.AltTraitForeColor = AltTraitForeColor
    TargetCopy.AltTraitBackColor = AltTraitBackColor
    TargetCopy.AltTraitBorderColor = AltTraitBorderColor
    TargetCopy.SelectedTraitForeColor = SelectedTraitForeColor
    TargetCopy.SelectedTraitBackColor = SelectedTraitBackColor
    TargetCopy.SelectedTraitBorderColor = SelectedTraitBorderColor

    TargetCopy.DirtyTraitForeColor = DirtyTraitForeColor
    TargetCopy.DirtyTraitBackColor = DirtyTraitBackColor
    TargetCopy.DirtyTraitBorderColor = DirtyTraitBorderColor
    TargetCopy.BonusTraitForeColor = BonusTraitForeColor
    TargetCopy.BonusHightlightedTraitForeColor = BonusHightlightedTraitForeColor
    TargetCopy.HightlightedTraitForeColor = HightlightedTraitForeColor

  End Sub

  ''' <summary>
  ''' The key is built the same way as in ReadSettings: with Name "Traits" and ProfileName "Dark"
  ''' the key is "Traits:Dark", and with an empty ProfileName it is just "Traits".
  ''' </summary>
  Public Overrides Sub SaveSettings(ByVal UserSettings As SettingsManager, Optional ByVal ProfileName As String = "")

    ' get settings-file appropriate Name of this object
    Dim objectName As String = Name
    ' An empty ProfileName is the test for "no profile"; any non-empty text, even a space, adds
    ' the suffix.
    If ProfileName <> "" Then objectName = objectName & ":" & ProfileName

    'first, call the base save
    MyBase.SaveSettings(UserSettings, ProfileName)

    'then add the fields stored in this object
    UserSettings.ColorValue(objectName, "TraitForeColor") = TraitForeColor
    UserSettings.ColorValue(objectName, "TraitBackColor") = TraitBackColor
    UserSettings.ColorValue(objectName, "TraitBorderColor") = TraitBorderColor
    UserSettings.ColorValue(objectName, "AltTraitForeColor") = AltTraitForeColor
    UserSettings.ColorValue(objectName, "AltTraitBackColor") = AltTraitBackColor
    UserSettings.ColorValue(objectName, "AltTraitBorderColor") = AltTraitBorderColor
    UserSettings.ColorValue(objectName, "SelectedTraitForeColor") = SelectedTraitForeColor
    UserSettings.ColorValue(objectName, "SelectedTraitBackColor") = SelectedTraitBackColor
    UserSettings.ColorValue(objectName, "SelectedTraitBorderColor") = SelectedTraitBorderColor
    UserSettings.ColorValue(objectName, "DirtyTraitForeColor") = DirtyTraitForeColor
    UserSettings.ColorValue(objectName, "DirtyTraitBackColor") = DirtyTraitBackColor
    UserSettings.ColorValue(objectName, "DirtyTraitBorderColor") = DirtyTraitBorderColor
    UserSettings.ColorValue(objectName, "BonusTraitForeColor") = BonusTraitForeColor
    UserSettings.ColorValue(objectName, "BonusHightlightedTraitForeColor") = BonusHightlightedTraitForeColor
    UserSettings.ColorValue(objectName, "HightlightedTraitForeColor") = HightlightedTraitForeColor

  End Sub

  ''' <summary>
  ''' The key must match the one SaveSettings built, or none of the saved colors are found.
  ''' </summary>
  Public Overrides Sub ReadSettings(ByVal UserSettings As SettingsManager, Optional ByVal ProfileName As String = "")

    ' get settings-file appropriate Name of this object
    Dim objectName As String = Name
    If ProfileName <> "" Then objectName = objectName & ":" & ProfileName

    ' first, call the base read
    MyBase.ReadSettings(UserSettings, ProfileName)

    ' then, get the fields stored in this object
    TraitForeColor = UserSettings.ColorValue(objectName, "TraitForeColor", TraitForeColor)
    TraitBackColor = UserSettings.ColorValue(objectName, "TraitBackColor", TraitBackColor)
    TraitBorderColor = UserSettings.ColorValue(objectName, "TraitBorderColor", TraitBorderColor)
    AltTraitForeColor = UserSettings.ColorValue(objectName, "AltTraitForeColor", AltTraitForeColor)
    AltTraitBackColor = UserSettings.ColorValue(objectName, "AltTraitBackColor", AltTraitBackColor)
    AltTraitBorderColor = UserSettings.ColorValue(objectName, "AltTraitBorderColor", AltTraitBorderColor)
    SelectedTraitForeColor = UserSettings.ColorValue(objectName, "SelectedTraitForeColor", SelectedTraitForeColor)
    SelectedTraitBackColor = UserSettings.ColorValue(objectName, "SelectedTraitBackColor", SelectedTraitBackColor)
    SelectedTraitBorderColor = UserSettings.ColorValue(objectName, "SelectedTraitBorderColor", SelectedTraitBorderColor)
    DirtyTraitForeColor = UserSettings.ColorValue(objectName, "DirtyTraitForeColor", DirtyTraitForeColor)
    DirtyTraitBackColor = UserSettings.ColorValue(objectName, "DirtyTraitBackColor", DirtyTraitBackColor)
    DirtyTraitBorderColor = UserSettings.ColorValue(objectName, "DirtyTraitBorderColor", DirtyTraitBorderColor)
    BonusTraitForeColor = UserSettings.ColorValue(objectName, "BonusTraitForeColor", BonusTraitForeColor)
    BonusHightlightedTraitForeColor = UserSettings.ColorValue(objectName, "BonusHightlightedTraitForeColor", BonusHightlightedTraitForeColor)
    HightlightedTraitForeColor = UserSettings.ColorValue(objectName, "HightlightedTraitForeColor", HightlightedTraitForeColor)

  End Sub

  ''' <summary>
  ''' Produces a plain-text dump with one "Key: value" line per color, each ended by CR/LF and
  ''' appended after the base class's lines.
  ''' </summary>
  Public Overrides Function ListSettings() As String

    Dim S As String = ""

    'first, call the base copy
    S = MyBase.ListSettings()

    'then add the fields stored in this object
    S = S & "TraitForeColor: " & GetColorToHexOrName(TraitForeColor) & vbCrLf
    S = S & "TraitBackColor: " & GetColorToHexOrName(TraitBackColor) & vbCrLf
    S = S & "TraitBorderColor: " & GetColorToHexOrName(TraitBorderColor) & vbCrLf
    S = S & "AltTraitForeColor: " & GetColorToHexOrName(AltTraitForeColor) & vbCrLf
    S = S & "AltTraitBackColor: " & GetColorToHexOrName(AltTraitBackColor) & vbCrLf
    S = S & "AltTraitBorderColor: " & GetColorToHexOrName(AltTraitBorderColor) & vbCrLf
    S = S & "SelectedTraitForeColor: " & GetColorToHexOrName(SelectedTraitForeColor) & vbCrLf
    S = S & "SelectedTraitBackColor: " & GetColorToHexOrName(SelectedTraitBackColor) & vbCrLf
    S = S & "SelectedTraitBorderColor: " & GetColorToHexOrName(SelectedTraitBorderColor) & vbCrLf
    S = S & "DirtyTraitForeColor: " & GetColorToHexOrName(DirtyTraitForeColor) & vbCrLf
    S = S & "DirtyTraitBackColor: " & GetColorToHexOrName(DirtyTraitBackColor) & vbCrLf
    S = S & "DirtyTraitBorderColor: " & GetColorToHexOrName(DirtyTraitBorderColor) & vbCrLf
    S = S & "BonusTraitForeColor: " & GetColorToHexOrName(BonusTraitForeColor) & vbCrLf
    S = S & "BonusHightlightedTraitForeColor: " & GetColorToHexOrName(BonusHightlightedTraitForeColor) & vbCrLf
    S = S & "HightlightedTraitForeColor: " & GetColorToHexOrName(HightlightedTraitForeColor) & vbCrLf

    ' The result holds the base lines first, then the fifteen trait lines in declaration order.
    Return S

  End Function


End Class
