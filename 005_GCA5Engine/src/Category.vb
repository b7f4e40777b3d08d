' Holds one category's name, code and item type, plus a flag recording whether it was found in the
' character, the library or both. XMLRead fills it from a category element.
Imports System.Xml

<Serializable()>
Public Class Category

  ''' <summary>
  ''' Plain sequential values, not bit flags, so they cannot be combined.
  ''' </summary>
  Enum CategoryFlags
    FoundInBothCharAndLib = 0
    FoundInCharOnly = 1
    FoundInLibOnly = 2
  End Enum

#Region " Members "

  Private _Name As String = ""
  Private _Code As String = ""
  Private _ItemType As Integer = 0
  Private _Flag As CategoryFlags = CategoryFlags.FoundInBothCharAndLib

#End Region
#Region " Properties "

  Public Property Name As String
    Get
      Name = _Name
    End Get
    Set(value As String)
      _Name = value
    End Set
  End Property

  Public Property Code As String
    Get
      Code = _Code
    End Get
    Set(value As String)
      _Code = value
    End Set
  End Property

  Public Property ItemType As Integer
    Get
      ItemType = _ItemType
    End Get
    Set(value As Integer)
      _ItemType = value
    End Set
  End Property

  Public Property Flag As CategoryFlags
    Get
      Flag = _Flag
    End Get
    Set(value As CategoryFlags)
      _Flag = value
    End Set
  End Property
  ''' <summary>
  ''' Joins the item type and the lower-cased name, so ItemType 3 with Name "Combat" gives
  ''' "3combat"; names that differ only by case within one item type share a key.
  ''' </summary>
  Public ReadOnly Property CollectionKey As String
    Get
      CollectionKey = CStr(ItemType) + Name.ToLower
    End Get
  End Property

#End Region

  Public Function XMLRead(ByVal Reader As XmlReader) As Boolean

    ' this reads in the XML for a Category and returns it to the calling class
    ' this begins with the element after the <category>
    ' and it ends when it reads in the closing </category>

    Dim currentElement As String = ""
    Dim textData As String = ""

    While (Reader.Read)

      Select Case Reader.NodeType

        Case XmlNodeType.Element

          currentElement = Reader.Name

        Case XmlNodeType.Text

          textData = Reader.Value
          Select Case currentElement
            Case "name"
              Name = textData
            Case "code"
              Code = textData
            Case "itemtype"
              ' The file stores the item type as a name, which GetListToUseFromName turns into the
              ' integer kept here. Flag is never read from XML and keeps its default.
              ItemType = GetListToUseFromName(textData)
          End Select

        Case XmlNodeType.EndElement

          If Reader.Name = "category" Then Exit While

      End Select

    End While

    Return True

  End Function


End Class
