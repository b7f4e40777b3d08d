''' <summary>
''' Names one trait by its plain name, an optional extension and its list type, and turns them back
''' into text. The string constructor splits a definition into prefix, name and extension using
''' SepNameAndPrefix and SepNameAndExt, then maps the prefix to a type with ReturnListForPrefix.
''' </summary>
<Serializable()> Public Class TraitRef
    Private _Name As String
    Private _NameExt As String
    Private _ItemType As TraitTypes

    Public Sub New()
        _Name = ""
        _NameExt = ""
        _ItemType = TraitTypes.Other
        InitializeData()
    End Sub

    Public Sub New(ByVal FromStringDef As String)
        Dim FullNamePart As String = ""
        Dim TraitNamePart As String = ""
        Dim ExtPart As String = ""
        Dim TraitType As Integer = 0

        _Name = ""
        _NameExt = ""
        _ItemType = TraitTypes.Other

        InitializeData()

        SepNameAndPrefix(FromStringDef, FullNamePart, TraitNamePart)
        SepNameAndExt(TraitNamePart, TraitNamePart, ExtPart)
        TraitType = ReturnListForPrefix(FullNamePart)
        ' A type number outside 0 to 12 is treated as 0.
        If TraitType > 12 OrElse TraitType < 0 Then TraitType = 0

        Name = TraitNamePart
        NameExt = ExtPart
        ItemType = TraitType
    End Sub

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property NameExt() As String
        Get
            Return _NameExt
        End Get
        Set(ByVal value As String)
            _NameExt = value
        End Set
    End Property

    Public Property ItemType() As TraitTypes
        Get
            Return _ItemType
        End Get
        Set(ByVal value As TraitTypes)
            _ItemType = value
        End Set
    End Property

    Private Sub InitializeData()
        Name = ""
        NameExt = ""
        ItemType = TraitTypes.Other
    End Sub

    Public Sub Clear()
        InitializeData()
    End Sub

    Public Function PrefixFullName() As String
        Dim Temp As String = ""

        ' The prefix and colon are added only for a positive ItemType; otherwise the result equals
        ' FullName.
        If ItemType > 0 Then
            Temp = ReturnListPrefix(ItemType) & ":"
        End If
        Temp = Temp & FullName()
        Return Temp
    End Function

    Public Function FullName() As String
        Dim Temp As String = ""

        Temp = Name
        ' The extension is appended in parentheses, e.g. Name "Foo" with NameExt "Bar" gives "Foo
        ' (Bar)"; an empty extension gives just "Foo".
        If NameExt <> "" Then Temp = Temp & " (" & NameExt & ")"
        Return Temp
    End Function

End Class
