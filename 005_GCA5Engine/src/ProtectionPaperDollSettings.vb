' Holds the display options for a character's protection paper doll: the character, one font, five
' colors, a desired width in pixels, and switches for hiding zero DR and including shield arcs.
Imports System.Drawing

<System.Serializable()> Public Class ProtectionPaperDollSettings

    Public Property Character As GCACharacter

    Public Property TextFont As Font = New Font("Microsoft Sans Serif", 8.25)
    Public Property TextColor As Color = Color.Black
    Public Property BackColor As Color = Color.White
    Public Property TextColorAlt As Color = Color.Black
    Public Property ShadeColor As Color = Color.LightGray
    Public Property BorderColor As Color = Color.Black

    Public Property DoNotShowDRZero As Boolean = False
    Public Property DesiredWidthInPixels As Integer = 0
    Public Property IncludeShieldArcs As Boolean = True


End Class
