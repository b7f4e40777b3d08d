' Holds small serializable records for the engine: a party of characters, a positioned display
' field that wraps a trait or modifier, a group item that reads and writes itself as XML, and a
' named setting. RefField keeps its edges and sizes in step, with -1 meaning a value is not yet
' set, so that setting one of Top, Bottom or Height fills in a missing one from the other two, and
' likewise for Left, Right and Width. RefItem's XMLRead and XMLWrite work as a pair on a
' "groupitem" element, turning the item type into a list name on write and back into a number on
' read.
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Drawing
<Serializable()>
Public Class Party
    Public Characters As Collection
    ''' <summary>
    ''' Current is its own reference; nothing here checks that it is one of Characters.
    ''' </summary>
    Public Current As GCACharacter
End Class

'New Data Class for containing Fields in a character Record. Allows independent positioning, resizing
'and labelling if needed
<Serializable()>
Public Class RefField
    ''' <summary>
    ''' The constructor does not create this collection, so it stays Nothing until a caller assigns
    ''' one.
    ''' </summary>
    Public FieldObjects As Collection

    ''' <summary>
    ''' Sets only the flags, counters and pen; all six geometry values keep their -1 initial values
    ''' until assigned.
    ''' </summary>
    Public Sub New()
        IsTruncated = False
        IsSelected = False
        IsCombo = False
        ObjectsDisplayed = False
        IsComponent = 0
        IsLastComponent = False
        OutsideComponentLinesToDraw = 0
        ' Each instance gets its own Pen, so changing one field's pen leaves the others unchanged.
        LinePen = New Pen(Brushes.Black)
    End Sub

    Public Property IDKey As Long
        Get
            Return _IDKey
        End Get
        Set(value As Long)
            _IDKey = value
        End Set
    End Property

    ''' <summary>
    ''' Gives the string form of IDKey with a "k" prefix, so an IDKey of 42 yields "k42".
    ''' </summary>
    Public ReadOnly Property CollectionKey As String
        Get
            Return "k" & IDKey
        End Get
    End Property

    ''' <summary>
    ''' -1 marks an edge or size as unknown; the geometry setters test for values below 0 to decide
    ''' which value to derive.
    ''' </summary>
    Private pTop As Integer = -1
    Private pBottom As Integer = -1
    Private pLeft As Integer = -1
    Private pRight As Integer = -1
    Private pWidth As Integer = -1
    Private pHeight As Integer = -1
    Private pAlt As Boolean = False
    Private pObject As Object
    Private _IDKey As Long
    Private _IsTruncated As Boolean
    Public Property IsTruncated() As Boolean
        Get
            Return _IsTruncated
        End Get
        Set(ByVal value As Boolean)
            _IsTruncated = value
        End Set
    End Property
    Private _IsSelected As Boolean
    Public Property IsSelected() As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal value As Boolean)
            _IsSelected = value
        End Set
    End Property
    Private _IsCombo As Boolean
    Public Property IsCombo() As Boolean
        Get
            Return _IsCombo
        End Get
        Set(ByVal value As Boolean)
            _IsCombo = value
        End Set
    End Property
    Private _ObjectsDisplayed As Boolean

    Public Property ObjectsDisplayed() As Boolean
        Get
            Return _ObjectsDisplayed
        End Get
        Set(ByVal value As Boolean)
            _ObjectsDisplayed = value
        End Set
    End Property
    Private _IsComponent As Integer
    Public Property IsComponent() As Integer
        Get
            Return _IsComponent
        End Get
        Set(ByVal value As Integer)
            _IsComponent = value
        End Set
    End Property
    Private _ComponentParent As RefField
    Public Property ComponentParent() As RefField
        Get
            Return _ComponentParent
        End Get
        Set(ByVal value As RefField)
            _ComponentParent = value
        End Set
    End Property

    Private _IsLastComponent As Boolean
    Public Property IsLastComponent() As Boolean
        Get
            Return _IsLastComponent
        End Get
        Set(ByVal value As Boolean)
            _IsLastComponent = value
        End Set
    End Property
    Private _OutsideComponentLinesToDraw As Integer
    Public Property OutsideComponentLinesToDraw() As Integer
        Get
            Return _OutsideComponentLinesToDraw
        End Get
        Set(ByVal value As Integer)
            _OutsideComponentLinesToDraw = value
        End Set
    End Property

    Private _LinePen As Pen
    Public Property LinePen() As Pen
        Get
            Return _LinePen
        End Get
        Set(ByVal value As Pen)
            _LinePen = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return pTop
        End Get
        Set(ByVal newvalue As Integer)
            ' Derives a value only while one of Height and Bottom is still unknown: with Bottom
            ' 120 and Height unset, setting Top to 100 gives Height 20. Once all three are known,
            ' moving Top changes neither Bottom nor Height.
            pTop = newvalue
            If pHeight < 0 AndAlso pBottom > 0 Then
                pHeight = pBottom - pTop
            ElseIf pBottom < 0 And pHeight > 0 Then
                pBottom = pTop + pHeight
            End If
        End Set
    End Property

    Public Property Bottom() As Integer
        Get
            Return pBottom
        End Get
        Set(ByVal newvalue As Integer)
            pBottom = newvalue
            ' Top counts as known only when it is greater than 0, so with Top 0 and Bottom 50,
            ' Height stays -1 here.
            If pHeight < 0 And pTop > 0 Then
                pHeight = pBottom - pTop
            ElseIf pTop < 0 And pHeight > 0 Then
                ' With Top unset and Height 20, setting Bottom to 120 sets Top to 100.
                pTop = pBottom - pHeight
            End If
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return pLeft
        End Get
        Set(ByVal newvalue As Integer)
            pLeft = newvalue
            ' The horizontal form of the same rule: with Width 80 and Right unset, setting Left to
            ' 10 gives Right 90.
            If pWidth < 0 And pRight > 0 Then
                pWidth = pRight - pLeft
            ElseIf pRight < 0 And pWidth > 0 Then
                pRight = pLeft + pWidth
            End If
        End Set
    End Property

    Public Property Right() As Integer
        Get
            Return pRight
        End Get
        Set(ByVal newvalue As Integer)
            pRight = newvalue
            If pWidth < 0 And pLeft > 0 Then
                pWidth = pRight - pLeft
            ElseIf pLeft < 0 And pWidth > 0 Then
                ' With Left unset and Width 80, setting Right to 200 gives Left 120.
                pLeft = pRight - pWidth
            End If
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return pWidth
        End Get
        Set(ByVal newvalue As Integer)
            pWidth = newvalue
            ' Width fills in an unknown edge from the known one: with Left 10, setting Width to 80
            ' gives Right 90, and with only Right 200 known it gives Left 120.
            If pRight < 0 And pLeft > 0 Then
                pRight = pLeft + pWidth
            ElseIf pLeft < 0 And pRight > 0 Then
                pLeft = pRight - pWidth
            End If
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return pHeight
        End Get
        Set(ByVal newvalue As Integer)
            pHeight = newvalue
            ' With Top unset and Bottom 120, setting Height to 20 gives Top 100.
            If pBottom < 0 And pTop > 0 Then
                pBottom = pTop + pHeight
            ElseIf pTop < 0 And pBottom > 0 Then
                pTop = pBottom - pHeight
            End If
        End Set
    End Property

    Public Property Point() As Point
        Get
            ' Reads the raw Left and Top values, so an unset field gives the point (-1, -1).
            Point = New Point(pLeft, pTop)
        End Get
        Set(ByVal newvalue As Point)
            ' Writes the raw fields without the derivation the Left and Top setters do, so Right
            ' and Bottom keep their old values.
            pLeft = newvalue.X
            pTop = newvalue.Y
        End Set
    End Property

    Public Property Size() As Size
        Get
            Size = New Size(pWidth, pHeight)
        End Get
        Set(ByVal newvalue As Size)
            pWidth = newvalue.Width
            pHeight = newvalue.Height
            ' Unlike the single setters, this always recomputes Right and Bottom from the current
            ' Left and Top: with Left still -1, a width of 50 gives Right 49.
            pRight = pLeft + pWidth
            pBottom = pTop + pHeight
        End Set
    End Property

    Public Property Alt() As Boolean
        Get
            Return pAlt
        End Get
        Set(ByVal newvalue As Boolean)
            pAlt = newvalue
        End Set
    End Property

    Public Property Data() As Object
        Get
            Return pObject
        End Get
        Set(ByVal newvalue As Object)
            pObject = newvalue
        End Set
    End Property
    ''' <summary>
    ''' For a trait, builds "name, Score n, Points p" for stats and "name, Level x, Points p" for
    ''' skills and spells, while other trait types get only name and points. A modifier uses its own
    ''' ToString, and anything else, including Nothing, gives the fixed text.
    ''' </summary>
    Public Overrides Function ToString() As String
        If TypeOf (pObject) Is GCATrait Then
            Dim mCTrait As GCATrait = pObject
            Dim myReturn As String = mCTrait.DisplayName & ", "
            Select Case mCTrait.ItemType
                Case TraitTypes.Stats
                    myReturn &= "Score " & mCTrait.Score & ", "
                Case TraitTypes.Skills, TraitTypes.Spells
                    myReturn &= "Level " & mCTrait.LevelName & ", "
            End Select
            myReturn &= "Points " & mCTrait.Points
            Return myReturn
        ElseIf TypeOf (pObject) Is GCAModifier Then
            Dim mCMod As GCAModifier = pObject
            Return mCMod.ToString
        End If
        Return "RefField object"
    End Function
End Class

<Serializable()>
Public Class RefItem
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Public Property NameExt() As String
        Get
            Return _NameExt
        End Get
        Set(ByVal Value As String)
            _NameExt = Value
        End Set
    End Property
    Public Property ItemType() As Integer
        Get
            Return _ItemType
        End Get
        Set(ByVal Value As Integer)
            _ItemType = Value
        End Set
    End Property
    Public Property Group() As String
        Get
            Return _Group
        End Get
        Set(ByVal Value As String)
            _Group = Value
        End Set
    End Property
    Private _Name As String = ""
    Private _NameExt As String = ""
    Private _ItemType As Integer = 0
    Private _Group As String = ""

    ''' <summary>
    ''' Walks nodes forward and remembers the last element name, so each text node is stored in the
    ''' property that matches the element around it. Names it does not know are ignored, and an
    ''' empty element produces no text node, so its property keeps its default. Whitespace nodes
    ''' have their own node type and fall through. The result is True whenever the method returns.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim elementName As String = ""

        While Reader.Read()
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    elementName = Reader.Name
                Case XmlNodeType.Text
                    Dim Val As String = Reader.Value
                    Select Case elementName
                        Case "name"
                            Me.Name = Val
                        Case "nameext"
                            Me.NameExt = Val
                        Case "itemtype"
                            ' Turns the list name written by XMLWrite back into the numeric item
                            ' type.
                            Me.ItemType = GetListToUseFromName(Val)
                    End Select
                Case XmlNodeType.EndElement
                    ' Stops at the item's own closing tag, leaving the reader inside the
                    ' surrounding document for the caller to continue from.
                    If Reader.Name = "groupitem" Then
                        Exit While
                    End If
            End Select
        End While
        Return True
    End Function

    ''' <summary>
    ''' Writes the same element names that XMLRead expects, so an item can be written and read back.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("groupitem")

        Writer.WriteElementString("name", Me.Name)
        ' An empty NameExt is left out; reading it back leaves NameExt at its default "", so the
        ' value still round-trips.
        If Me.NameExt <> "" Then
            Writer.WriteElementString("nameext", Me.NameExt)
        End If
        ' Stores the item type as a list name rather than a number; XMLRead maps it back with
        ' GetListToUseFromName.
        Writer.WriteElementString("itemtype", ReturnListName(Me.ItemType))

        Writer.WriteEndElement()
    End Sub


End Class

<Serializable()>
Public Class CSetting
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal Val As String)
            _Value = Val
        End Set
    End Property
    Public Property Section() As String
        Get
            Return _Section
        End Get
        Set(ByVal Val As String)
            _Section = Val
        End Set
    End Property
    Public Property Type() As Integer
        Get
            Return _Type
        End Get
        Set(ByVal Val As Integer)
            _Type = Val
        End Set
    End Property
    Public Property CommentText() As String
        Get
            Return _CommentText
        End Get
        Set(ByVal Value As String)
            _CommentText = Value
        End Set
    End Property
    Private _Name As String = ""
    Private _Value As String = ""
    Private _Section As String = ""
    ''' <summary>
    ''' Has no initializer, so Type starts at 0 as any Integer does.
    ''' </summary>
    Private _Type As Integer
    Private _CommentText As String = "" 'get the commenttext for save operations

End Class
