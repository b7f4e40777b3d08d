''' <summary>
''' Splits a full item name into prefix, name and extension once, in the constructor, and then
''' exposes the parts read-only. The raw prefix chooses the TraitType, and Prefix becomes that
''' type's list prefix. When that list prefix is empty but a raw prefix existed, the raw prefix is
''' kept after being passed to RemoveFromEnd with a colon. FullName puts the trimmed extension in
''' parentheses after the name and leaves them out when the extension is blank, so the name Sword
''' with extension " Broad " gives "Sword (Broad)". FullNameWithPrefix puts the upper-cased prefix
''' and a colon in front.
''' </summary>
<System.Serializable()> Public Class NameSplitter
    Private MyPrefix As String = ""
    Private MyName As String = ""
    Private MyNameAndExt As String = ""
    Private MyExt As String = ""
    Private MyTraitType As TraitTypes = TraitTypes.Other

    Public Sub New(ByVal FullName As String)
        Dim StringPrefix As String = ""
        SepNameAndPrefix(FullName, StringPrefix, MyNameAndExt)
        SepNameAndExt(MyNameAndExt, MyName, MyExt)
        MyTraitType = ReturnTraitTypeForPrefix(StringPrefix)
        MyPrefix = ReturnListPrefix(MyTraitType)

        If MyPrefix = "" AndAlso Not StringPrefix = "" Then
            MyPrefix = RemoveFromEnd(StringPrefix, ":", True)
        End If
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return MyName
        End Get
    End Property

    Public ReadOnly Property Extension() As String
        Get
            Return MyExt
        End Get
    End Property

    Public ReadOnly Property Prefix() As String
        Get
            Return MyPrefix
        End Get
    End Property

    Public ReadOnly Property TraitType() As TraitTypes
        Get
            Return MyTraitType
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Dim Temp As String = ""
            Temp = MyName
            If Not MyExt.Trim = "" Then
                Temp = Temp & " (" & MyExt.Trim & ")"
            End If
            Return Temp
        End Get
    End Property

    Public ReadOnly Property FullNameWithPrefix() As String
        Get
            Dim Temp As String = ""
            Temp = FullName
            If Not Prefix = "" Then
                Temp = MyPrefix.ToUpper & ":" & Temp
            End If
            Return Temp
        End Get
    End Property

End Class
