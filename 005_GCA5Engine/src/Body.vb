Imports System.Xml

''' <summary>
''' A body: its hit locations (BodyItem), kept in data file order and keyed by lowercased name.
''' Filled from [Body] data file lines (AddTaggedData), copied to characters and loadouts, and
''' saved with them as a "body" element.
''' </summary>
<Serializable()> Public Class Body
    Implements IEnumerable

    Public Const XMLBlockTag = "body"
    Public Property Name As String = ""
    Public Property Description As String = ""
    Private _Items As New Collection

    ReadOnly Property CollectionKey() As String
        Get
            Return Name.ToLower
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return _Items.Count
        End Get
    End Property

    ''' <summary>
    ''' By position (1 to Count) or by location name, in any case.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As BodyItem
        Get
            Return CType(_Items(Index), BodyItem)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal LocationName As String) As BodyItem
        Get
            Return CType(_Items(LocationName.ToLower), BodyItem)
        End Get
    End Property

    Public Function Contains(ByVal LocationName As String) As Boolean
        Return _Items.Contains(LocationName.ToLower)
    End Function

    Public Sub Clear()
        Name = ""
        Description = ""
        _Items = New Collection
    End Sub

    ''' <summary>
    ''' A location with the name of one already held replaces it.
    ''' </summary>
    Public Sub Add(ByVal NewItem As BodyItem)
        If _Items.Contains(NewItem.CollectionKey) Then _Items.Remove(NewItem.CollectionKey)
        _Items.Add(NewItem, NewItem.CollectionKey)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Items.GetEnumerator()
    End Function

    ''' <summary>
    ''' Takes a description(...) line or a location line (name(...) with its tags). Returns False
    ''' for any other line.
    ''' </summary>
    Public Function AddTaggedData(ByVal LineToAdd As String) As Boolean
        Dim mTags As Dictionary(Of String, String) = ReturnTagDictionary(LineToAdd)

        If mTags.ContainsKey("name") Then
            Dim NewItem As New BodyItem
            NewItem.SetTags(mTags)
            Add(NewItem)
        ElseIf mTags.ContainsKey("description") Then
            Description = mTags("description")
        Else
            Return False
        End If
        Return True
    End Function

    Public Sub CopyTo(ByVal Target As Body)
        Dim NewItem As BodyItem
        Target.Clear()
        Target.Name = Name
        Target.Description = Description
        For Each SourceItem As BodyItem In _Items
            NewItem = New BodyItem
            SourceItem.CopyTo(NewItem)
            Target.Add(NewItem)
        Next
    End Sub

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement(XMLBlockTag)
        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("description", Description)
        For Each BI As BodyItem In _Items
            BI.XMLWrite(Writer)
        Next
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Expects the reader inside this body's element; reads up to its end element.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim CurrentElement As String = ""
        Dim NewItem As BodyItem

        Clear()
        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    If Reader.Name = BodyItem.XMLBlockTag Then
                        NewItem = New BodyItem
                        NewItem.XMLRead(Reader)
                        Add(NewItem)
                        CurrentElement = ""
                    Else
                        CurrentElement = Reader.Name
                    End If
                Case XmlNodeType.Text, XmlNodeType.CDATA
                    Select Case CurrentElement
                        Case "name" : Name = Reader.Value
                        Case "description" : Description = Reader.Value
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = XMLBlockTag Then Exit Do
                    CurrentElement = ""
            End Select
        Loop
        Return True
    End Function

End Class

''' <summary>
''' One hit location of a body: its groups, base and current DR, DB and HP, where it is drawn,
''' and the armor layers a loadout stacks on it.
''' </summary>
<Serializable()> Public Class BodyItem

    Public Const XMLBlockTag = "bodyitem"

    Public Property Name As String = ""
    ''' <summary>
    ''' Comma-separated groups the location belongs to, itself included (for InCat).
    ''' </summary>
    Public Property Group As String = ""
    Public Property BaseDR As String = "0"
    Public Property BaseDB As String = "0"
    Public Property BaseHP As String = "0"
    Public Property DR As String = "0"
    Public Property DB As String = "0"
    Public Property HP As String = "0"
    Public Property Display As Boolean = False
    Public Property Expanded As Boolean = False
    Public Property PosX As Integer = 0
    Public Property PosY As Integer = 0
    Public Property Width As Integer = 0
    Public Property Height As Integer = 0
    ''' <summary>
    ''' Set while a loadout rebuilds or copies the location's values.
    ''' </summary>
    Public Property Freeze As Boolean = False

    ''' <summary>
    ''' Number of armor layers that count as layers.
    ''' </summary>
    Public Property Layers As Integer = 0
    ''' <summary>
    ''' ArmorLayer objects, keyed by the armor item's CollectionKey (innate layers unkeyed).
    ''' </summary>
    Public Property ArmorLayers As New Collection
    Public Property WaitList As New Collection
    Public Property ThereAreUnstackedDeflectItems As Boolean = False
    Public Property ThereAreUnstackedFortifyItems As Boolean = False

    ''' <summary>
    ''' Drawing of the location on the protection image: a glow around its box.
    ''' </summary>
    Public Property Glow As Boolean = False
    Public Property GlowBorderColor As Color = Color.Gold
    Public Property GlowBorderExtension As Integer = 4
    Public Property GlowBorderMaxTransparency As Integer = 0

    ReadOnly Property CollectionKey() As String
        Get
            Return Name.ToLower
        End Get
    End Property

    ''' <summary>
    ''' Sets the location from data file tags (name, group, display, expanded, posx, posy, width,
    ''' height, basedr, basedb, basehp, dr, db, hp). DR, DB and HP start at their base values.
    ''' </summary>
    Public Sub SetTags(ByVal Tags As Dictionary(Of String, String))
        Dim HasDR, HasDB, HasHP As Boolean
        For Each Tag As KeyValuePair(Of String, String) In Tags
            Select Case Tag.Key
                Case "name" : Name = Tag.Value
                Case "group" : Group = Tag.Value
                Case "display" : Display = (Val(Tag.Value) <> 0)
                Case "expanded" : Expanded = (Val(Tag.Value) <> 0)
                Case "posx" : PosX = CInt(Val(Tag.Value))
                Case "posy" : PosY = CInt(Val(Tag.Value))
                Case "width" : Width = CInt(Val(Tag.Value))
                Case "height" : Height = CInt(Val(Tag.Value))
                Case "basedr" : BaseDR = Tag.Value
                Case "basedb" : BaseDB = Tag.Value
                Case "basehp" : BaseHP = Tag.Value
                Case "dr" : DR = Tag.Value : HasDR = True
                Case "db" : DB = Tag.Value : HasDB = True
                Case "hp" : HP = Tag.Value : HasHP = True
            End Select
        Next
        If Not HasDR Then DR = BaseDR
        If Not HasDB Then DB = BaseDB
        If Not HasHP Then HP = BaseHP
    End Sub

    ''' <summary>
    ''' The data file line for this location, as Body.AddTaggedData reads it back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim S As String = "name(" & Name & "), group(" & Group & ")"
        If Display Then S &= ", display(-1)"
        If Expanded Then S &= ", expanded(-1)"
        If PosX <> 0 OrElse PosY <> 0 Then S &= ", posx(" & CStr(PosX) & "), posy(" & CStr(PosY) & ")"
        If Width <> 0 OrElse Height <> 0 Then S &= ", width(" & CStr(Width) & "), height(" & CStr(Height) & ")"
        If BaseDB <> "0" Then S &= ", basedb(" & BaseDB & ")"
        If BaseDR <> "0" Then S &= ", basedr(" & BaseDR & ")"
        If BaseHP <> "0" Then S &= ", basehp(" & BaseHP & ")"
        Return S
    End Function

    ''' <summary>
    ''' Copies the location's data; the armor layers are rebuilt by the loadout and not copied.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As BodyItem)
        Target.Name = Name
        Target.Group = Group
        Target.BaseDR = BaseDR
        Target.BaseDB = BaseDB
        Target.BaseHP = BaseHP
        Target.DR = DR
        Target.DB = DB
        Target.HP = HP
        Target.Display = Display
        Target.Expanded = Expanded
        Target.PosX = PosX
        Target.PosY = PosY
        Target.Width = Width
        Target.Height = Height
    End Sub

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement(XMLBlockTag)
        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("group", Group)
        Writer.WriteElementString("basedr", BaseDR)
        Writer.WriteElementString("basedb", BaseDB)
        Writer.WriteElementString("basehp", BaseHP)
        Writer.WriteElementString("dr", DR)
        Writer.WriteElementString("db", DB)
        Writer.WriteElementString("hp", HP)
        Writer.WriteElementString("display", If(Display, "-1", "0"))
        Writer.WriteElementString("expanded", If(Expanded, "-1", "0"))
        Writer.WriteElementString("posx", CStr(PosX))
        Writer.WriteElementString("posy", CStr(PosY))
        Writer.WriteElementString("width", CStr(Width))
        Writer.WriteElementString("height", CStr(Height))
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Expects the reader on this location's element; reads up to its end element.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim Tags As New Dictionary(Of String, String)
        Dim CurrentElement As String = ""
        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    CurrentElement = Reader.Name
                Case XmlNodeType.Text, XmlNodeType.CDATA
                    If CurrentElement <> "" Then Tags(CurrentElement) = Reader.Value
                Case XmlNodeType.EndElement
                    If Reader.Name = XMLBlockTag Then Exit Do
                    CurrentElement = ""
            End Select
        Loop
        SetTags(Tags)
        Return True
    End Function

    ''' <summary>
    ''' One layer of protection on a location: the DR/DB text an armor item (or the innate base
    ''' and bonus values) gives it, and how it stacks.
    ''' </summary>
    <Serializable()> Public Class ArmorLayer
        Public Property DR As String = "0"
        Public Property DB As String = "0"
        Public Property Deflect As Integer = 0
        Public Property Fortify As Integer = 0
        Public Property ApplyThisDeflect As Boolean = False
        Public Property ApplyThisFortify As Boolean = False
        Public Property ArmorItem As New GCATrait
        Public Property IsInnateDRValue As Boolean = False
        Public Property CountAsLayer As Boolean = True
        Public Property IsFlexible As Boolean = False
        Public Property FootnoteSymbol As String = ""
        Public Property WaitListed As Boolean = False
        ''' <summary>
        ''' The layer's DR split by damage type, keyed by ArmorValue.CollectionKey.
        ''' </summary>
        Public Property NewDRValues As New Dictionary(Of String, ArmorValue)
    End Class

    ''' <summary>
    ''' A DR value against one damage type ("" for any type).
    ''' </summary>
    <Serializable()> Public Class ArmorValue
        Public Property DR As String = "0"
        Public Property DamageType As String = ""
        Public Function CollectionKey() As String
            Return DamageType
        End Function
    End Class

End Class
