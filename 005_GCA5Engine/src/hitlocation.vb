' Two small serializable records for hit location tables: HitLocationLine holds a roll, location,
' penalty and notes, and HitLocationNote holds a key and its text. Each has defaults that Clear
' restores, a CopyTo for field-by-field copies, and an XMLWrite/XMLRead pair that stores every
' field as a child element of its own block tag.
Option Strict On

Imports System.Xml

<Serializable()> _
Public Class HitLocationLine
	Public Const XMLBlockTag As String = "hitlocationline"

	Private _Roll As String = "-"
	Public Property Roll() As String
		Get
			Return _Roll
		End Get
		Set(ByVal value As String)
			_Roll = value
		End Set
	End Property

	Private _Location As String = "Body"
	Public Property Location() As String
		Get
			Return _Location
		End Get
		Set(ByVal value As String)
			_Location = value
		End Set
	End Property

	Private _Penalty As String = ""
	Public Property Penalty() As String
		Get
			Return _Penalty
		End Get
		Set(ByVal value As String)
			_Penalty = value
		End Set
	End Property

	Private _Notes As String = ""
	Public Property Notes() As String
		Get
			Return _Notes
		End Get
		Set(ByVal value As String)
			_Notes = value
		End Set
	End Property

	Public Sub Clear()
		Me.Roll = "-"
		Me.Location = "Body"
		Me.Penalty = ""
		Me.Notes = ""
	End Sub

	Public Sub CopyTo(Target As HitLocationLine)
		Target.Roll = Me.Roll
		Target.Location = Me.Location
		Target.Penalty = Me.Penalty
		Target.Notes = Me.Notes
	End Sub

	''' <summary>
	''' Gives a one-line label, for example roll(3-4),location(Body),penalty(),notes().
	''' </summary>
	Public Overrides Function ToString() As String
		Return "roll(" & Me.Roll & "),location(" & Me.Location & "),penalty(" & Me.Penalty & "),notes(" & Me.Notes & ")"
	End Function


	Public Sub XMLWrite(Writer As Xml.XmlWriter)
		Writer.WriteStartElement(XMLBlockTag)
			Writer.WriteElementString("roll", Me.Roll)
			Writer.WriteElementString("location", Me.Location)
			Writer.WriteElementString("penalty", Me.Penalty)
			Writer.WriteElementString("notes", Me.Notes)
		Writer.WriteEndElement
	End Sub

	''' <summary>
	''' Expects the reader at the hitlocationline start element. Clear runs first, so any child
	''' element missing from the file keeps its default; for example, a line with no location child
	''' reads back as Body. The last element name seen routes the next text node to a field, unknown
	''' names are ignored, and reading stops at this block's end tag.
	''' </summary>
	Public Function XMLRead(Reader As XmlReader) as Boolean
		Dim CurXMLBlock as String = ""
		Me.Clear

	  while Reader.Read()
      Select Reader.NodeType
				case XmlNodeType.Element
					CurXMLBlock = Reader.Name
        Case XmlNodeType.Text
					' A self-closing child element yields no text node, so that field keeps its
					' default.
					Dim Text As String = Reader.Value
					Select Case CurXMLBlock
						Case "roll"
							Me.Roll = Text
						Case "location"
							Me.Location = Text
						Case "penalty"
							Me.Penalty = Text
						Case "notes"
							me.Notes = Text
						End Select
				Case XmlNodeType.EndElement
					If Reader.Name = XMLBlockTag Then
						Exit While
					End If
			End Select
    End While

    Return True
	End Function
End Class

<Serializable()> _
Public Class HitLocationNote
	Public Const XMLBlockTag As String = "hitlocationnote"

	Private _Key As String = "*"
	Public Property Key() As String
		Get
			Return _Key
		End Get
		Set(ByVal value As String)
			_Key = value
		End Set
	End Property

	Private _Value As String = ""
	Public Property Value() As String
		Get
			Return _Value
		End Get
		Set(ByVal value As String)
			_Value = value
		End Set
	End Property

	Public Sub Clear()
		Me.Key = "*"
		Me.Value = ""
	End Sub

	Public Sub CopyTo(Target As HitLocationNote)
		Target.Key = Me.Key
		Target.Value = Me.Value
	End Sub

	Public Overrides Function ToString() As String
		Return "note(" & Me.Key & "),text(" & Me.Value & ")"
	End Function

	Public Sub XMLWrite(Writer As Xml.XmlWriter)
		Writer.WriteStartElement(XMLBlockTag)
			Writer.WriteElementString("key", Me.Key)
			Writer.WriteElementString("value", Me.Value)
		Writer.WriteEndElement
	End Sub

	''' <summary>
	''' Follows the same scheme as HitLocationLine.XMLRead. Defaults are restored first, so a note
	''' without a key child keeps the key *; then each text node goes to the field named by the last
	''' element, and reading stops at the hitlocationnote end tag.
	''' </summary>
	Public Function XMLRead(Reader As XmlReader) as Boolean
		Dim CurXMLBlock as String = ""
		Me.Clear

	  while Reader.Read()
      Select Reader.NodeType
				case XmlNodeType.Element
					CurXMLBlock = Reader.Name
        Case XmlNodeType.Text
					Dim Text As String = Reader.Value
					Select Case CurXMLBlock
						Case "key"
							Me.Key = Text
						Case "value"
							Me.Value = Text
						End Select
				Case XmlNodeType.EndElement
					If Reader.Name = XMLBlockTag Then
						Exit While
					End If
			End Select
    End While

    Return True
	End Function
End Class
