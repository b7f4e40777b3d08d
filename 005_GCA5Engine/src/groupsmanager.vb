' Holds named Group objects in a dictionary keyed by the lowercased name, so lookups, creation and
' duplicate checks ignore case while each Group keeps the name it was given. NewGroup is the
' public way to add a group and returns the existing one for a repeated name. XMLRead and XMLWrite
' move the whole set to and from a groups element, delegating each entry to Group.
Option Strict On


Imports System.Collections.Generic
Imports System.Xml

<Serializable()> _
Public Class GroupsManager
	Private Groups As New Dictionary(of String, Group)

	Public Sub Clear()
		Groups = New Dictionary(of String, Group)
	End Sub

  Public Function Contains(GroupName As String) As Boolean
		GroupName = GroupName.tolower
		If Me.Groups.ContainsKey(GroupName) Then Return True
		Return False
  End Function

	Public Function Count() As Integer
		Return Groups.Count
	End Function

 ''' <summary>
 ''' A boxed Integer within range selects by position in the dictionary's enumeration order, and a
 ''' String selects by name regardless of case. Any other index, or a miss, gives Nothing.
 ''' </summary>
 Default Public ReadOnly Property Item(Index As Object) As Group
		Get
      If TypeOf Index Is Integer AndAlso CInt(Index) >= 0 AndAlso CInt(Index) < Me.Groups.Count Then Return Groups.ElementAt(CInt(Index)).Value
      If TypeOf Index Is String Then
      	Dim tempname As String = CStr(Index).ToLower
      	If Me.Groups.ContainsKey(tempname) Then Return Groups(tempname)
      End If
      Return Nothing
		End Get
	End Property

	''' <summary>
	''' Returns False and keeps the existing entry when the name is already present, so a repeated
	''' group in a file is dropped on read.
	''' </summary>
	Private Function Add(newGroup As Group) As Boolean
		Dim newname As String = newGroup.Name.tolower
    If Me.Groups.ContainsKey(newname) Then Return False
    Me.Groups.Add(newname, newGroup)
    Return True
	End Function

	Public Function NewGroup(GroupName As String) As Group
		Dim NewName As String = GroupName.tolower
  	If Me.Groups.ContainsKey(NewName) Then Return Me.Groups(NewName)
  	Dim OutGroup As New Group
		OutGroup.Name = GroupName
   	Me.Groups.Add(NewName, OutGroup)
   	Return Me.Groups(NewName)
	End Function

	''' <summary>
	''' The names come back lowercased, as they are stored as keys.
	''' </summary>
	Public Function AllGroupNames() As Collection
		Dim curentry As KeyValuePair(of String, Group)
		Dim Outlist As New Collection
		
        For Each curentry In Groups
			Outlist.Add(curentry.Key, curentry.Key)
        Next
        
        Return Outlist
	End Function

	''' <summary>
	''' The target is emptied first. Each copy is created under the lowercased key before
	''' Group.CopyTo fills it.
	''' </summary>
	Public Sub CopyTo(TargetCopy As GroupsManager)
		TargetCopy.Clear
		Dim curgroup As Group

		For Each curentry In Groups
			curgroup = TargetCopy.NewGroup(curentry.Key)
			Groups(curentry.Key).CopyTo(curgroup)
		Next
	End Sub

	Public Function XMLRead(ByVal Reader As XmlReader) as Boolean
	  Dim curgroup As Group

	  ' An empty section (<groups count="0" />) has no closing tag to stop at.
	  If Reader.IsEmptyElement Then Return True
	  ' Reads until the closing groups tag; each group element is handed to Group.XMLRead, and
	  ' other elements are passed over.
	  while Reader.Read()
      Select Reader.NodeType
				case XmlNodeType.Element
		      if Reader.Name = "group" then
						curgroup = New Group
						curgroup.XMLRead(Reader)
		    	  Me.Add(curgroup)
          end if
        Case XmlNodeType.EndElement
					if Reader.Name = "groups" then
		     	  Exit While 
		    	End If
			End Select
    End While

    Return True

	End Function
  
	Public Sub XMLWrite(ByVal Writer As XmlWriter)
		Dim count As Integer
		Dim keys As Collection
		Dim curgroup As Group
    
    keys = Me.AllGroupNames
		count =  Me.Groups.Count

    Writer.WriteStartElement("groups")
		' The count attribute is not read back by XMLRead.
		Writer.WriteAttributeString("count", CStr(count)) 
		'cycle through each group and write it to file
		For each curkey As String In keys
			curgroup = Me.Groups(curkey)
       curgroup.XMLWrite(Writer)
		Next

    Writer.WriteEndElement()
    
  End Sub
End Class
