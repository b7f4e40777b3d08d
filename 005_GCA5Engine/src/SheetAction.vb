' Defines two serializable data holders for a sheet. SheetActionField carries an action's
' identity, target object, tag and drawing appearance, and can nest further fields. SheetOption is
' a named, typed setting with a prompt, display format, choice list and value. Every SheetOption
' constructor calls Clear first. Those that take a type then seed DefaultValue and Value from it,
' so any default passed in must be applied after that step. The list and value helpers convert
' between separated strings and the List array or the Value array, using a Parser for matched
' splitting.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization

<Serializable()>
Public Class SheetActionField

	''' <summary>
	''' Set once in the constructor from UniqueLong and exposed read-only through RunID, so it
	''' cannot be reassigned from outside.
	''' </summary>
	Private myIDKey As Long

	Public ReadOnly Property RunID As Long
		Get
			Return myIDKey
		End Get
	End Property


	Public Property FamilyGroup As Boolean = False

	Public Property Name As String = ""

	''' <summary>
	''' Lets one field carry further fields of the same type, so fields can nest into a tree.
	''' </summary>
	Public Property ExtraActionFields As New List(Of SheetActionField)

	Public Property UserData As Object
	Public Property ActionObject As Object
	Public Property ActionTag As String = ""
	Public Property ActionType As SheetAction


	''' <summary>
	''' Each instance creates its own pen: forest green at alpha 128 of 255, 4 units wide.
	''' </summary>
	Public Property HighlightPen As New Pen(Color.FromArgb(128, Color.ForestGreen), 4)
	Public Property EdgeAlign As EdgeAlign = EdgeAlign.Inside
	Public Property Dock As PanelDockStyle = PanelDockStyle.None
	Public Property Image As Image = Nothing
	Public Property BackColor As Color = SystemColors.Control
	Public Property ForeColor As Color = SystemColors.ControlText
	Public Property Text As String = ""
	Public Property ZOrder As Integer = 0   'order clicks


	Public Sub New()
		myIDKey = UniqueLong()
	End Sub


End Class

<Serializable()>
Public Class SheetOption

	Public Property Name As String = ""
	Public Property Type As OptionType = OptionType.YesNo
	Public Property List() As String()
	Public Property DefaultValue As Object = New Object           'hard coded and is not eligible to be user set. 
	Public Property Value As Object = New Object
	Public Property UserPrompt As String = ""
	Public Property DisplayFormat As New SheetOptionDisplayFormat

	Public Sub New()
		Clear()
	End Sub

	''' <summary>
	''' Type must be assigned before SetDefaultValuesByType, which branches on it. In the other
	''' order, the YesNo type left by Clear would be seeded instead.
	''' </summary>
	Public Sub New(ByVal Type As OptionType)
		Clear()
		Me.Type = Type
		SetDefaultValuesByType()
	End Sub

	Public Sub New(ByVal Name As String, ByVal Type As OptionType, ByVal UserPrompt As String, DisplayFormat As SheetOptionDisplayFormat)
		Clear()
		Me.Name = Name
		Me.Type = Type
		SetDefaultValuesByType()
		Me.UserPrompt = UserPrompt
		Me.DisplayFormat = DisplayFormat
	End Sub

	Public Sub New(ByVal Name As String, ByVal Type As OptionType, ByVal UserPrompt As String)
		Clear()
		Me.Name = Name
		Me.Type = Type
		SetDefaultValuesByType()
		Me.UserPrompt = UserPrompt
	End Sub

	Public Sub New(ByVal Name As String, ByVal Type As OptionType, ByVal DefaultValue As Object, ByVal UserPrompt As String)
		Clear()
		Me.Name = Name
		Me.Type = Type
		SetDefaultValuesByType()
		' Overrides only DefaultValue, while Value keeps the type's seeded value. For example, a
		' Color option given Color.Red as default still has Value Color.Black.
		Me.DefaultValue = DefaultValue
		Me.UserPrompt = UserPrompt
	End Sub

	Public Sub New(ByVal Name As String, ByVal Type As OptionType, ByVal DefaultValue As Object, ByVal UserPrompt As String, ByVal DisplayFormat As SheetOptionDisplayFormat)
		Clear()
		Me.Name = Name
		Me.Type = Type
		SetDefaultValuesByType()
		Me.DefaultValue = DefaultValue
		Me.UserPrompt = UserPrompt
		Me.DisplayFormat = DisplayFormat
	End Sub

	Public Sub New(ByVal Name As String, ByVal Type As OptionType, ByVal List() As String,
		ByVal DefaultValue As Object, ByVal UserPrompt As String, ByVal DisplayFormat As SheetOptionDisplayFormat)
		Clear()
		Me.Name = Name
		Me.Type = Type
		SetDefaultValuesByType()
		Me.List = List
		Me.DefaultValue = DefaultValue
		Me.UserPrompt = UserPrompt
		Me.DisplayFormat = DisplayFormat
	End Sub

	Public Sub New(ByVal Name As String, ByVal Type As OptionType, ByVal List() As String, ByVal DefaultValue As Object, ByVal UserPrompt As String)
		Clear()
		Me.Name = Name
		Me.Type = Type
		SetDefaultValuesByType()
		Me.List = List
		Me.DefaultValue = DefaultValue
		Me.UserPrompt = UserPrompt
	End Sub

	''' <summary>
	''' Resets to a YesNo option with a one-element list holding Nothing, so List(0) can be read
	''' afterwards. Value becomes a plain Object rather than True, because Clear does not seed
	''' values by type; the parameterless constructor leaves it that way.
	''' </summary>
	Public Sub Clear()
		Name = ""
		Type = OptionType.YesNo
		Dim BlankList(0) As String
		List = BlankList
		DefaultValue = New Object
		Value = New Object
		UserPrompt = ""
		DisplayFormat = New SheetOptionDisplayFormat
	End Sub


	Private Sub SetDefaultValuesByType()
		Select Case Type
			Case OptionType.Caption, OptionType.Header, OptionType.Text, OptionType.Var, OptionType.Box
				DefaultValue = ""
				Value = ""
			Case OptionType.Color
				DefaultValue = Color.Black
				Value = Color.Black
			Case OptionType.Font
				DefaultValue = New Font("Times New Roman", 10)
				Value = New Font("Times New Roman", 10)
			Case OptionType.TrueFalse, OptionType.YesNo
				DefaultValue = True
				Value = True		'True false stored bool, but stringvalue can be 
			Case OptionType.List
				DefaultValue = ""
				Value = ""
			' Value starts as the single Boolean False, not an array. The SetListValueFromString
			' methods replace it with a Boolean array.
			Case OptionType.ListArray		'array of boolean values, checkbox multi true false list
				Dim Flags(0) As Boolean
				DefaultValue = Flags(0)
				Value = Flags(0)
			Case OptionType.ListFlag, OptionType.ListNumber
				DefaultValue = 0
				Value = 0
			Case OptionType.ListOrdered
				DefaultValue = ""
				Value = ""
			Case OptionType.ListSelectedOrdered
				DefaultValue = ""
				Value = ""  'array of selected strings
			Case Else
				DefaultValue = New Object
				Value = New Object
		End Select

	End Sub

	'___________________________________________________________________________________

	Public Function StringFromList() As String
		' Joins List with "|", so {"a","b","c"} gives "a|b|c". List must hold at least one
		' element, since List(0) is read unconditionally.
		Dim StrB As New System.Text.StringBuilder
		StrB.Append(List(0))
		For Cnt As Integer = 1 To UBound(List)
			StrB.Append("|" & List(Cnt))
		Next
		Return StrB.ToString
	End Function

	Public Sub SetListFromString(ByVal InitString As String, Optional ByVal Separator As String = "|")
		List = Split(InitString, Separator)
	End Sub
	''' <summary>
	''' Splits through Parser with the given matching and trims each field. List is rebuilt with
	''' exactly NumFields entries.
	''' </summary>
	Public Sub SetListFromString(ByVal InitString As String, ByVal Separator As String, ByVal Matching As ParserMatch)
		Dim P As New Parser
		P.ParseWithMatching(InitString, Separator, Matching)
		Dim Num As Integer = P.NumFields - 1
		Dim NewList(Num) As String
		List = NewList
		For Idx As Integer = 0 To Num
			List(Idx) = Trim(P.Field(Idx))
		Next
	End Sub

	Public Sub SetListValueFromString(ByVal InitString As String, Optional ByVal Separator As String = "|")
		Select Case Type
			Case OptionType.ListArray   'array of booleans
				' Any entry other than exactly "0" counts as True, so "1|0|x" gives {True, False,
				' True}. An empty string splits into one empty entry and so gives {True}.
				Dim sList() As String = Split(InitString, Separator)
				Dim b(UBound(sList)) As Boolean
				For Cnt As Integer = 0 To UBound(sList)
					If sList(Cnt) = "0" Then
						b(Cnt) = False
					Else
						b(Cnt) = True
					End If
				Next
				Value = b
			Case Else
				Value = Split(InitString, Separator)
		End Select
	End Sub

	''' <summary>
	''' Unlike the overload above, this also overwrites List with the parsed, trimmed fields. For
	''' non-ListArray types, Value then refers to that same array.
	''' </summary>
	Public Sub SetListValueFromString(ByVal InitString As String, ByVal Separator As String, ByVal Matching As ParserMatch)
		Dim P As New Parser
		P.ParseWithMatching(InitString, Separator, Matching)
		Dim Num As Integer = P.NumFields - 1
		Dim NewList(Num) As String
		List = NewList
		For Idx As Integer = 0 To Num
			List(Idx) = Trim(P.Field(Idx))
		Next
		Select Case Type
			Case OptionType.ListArray   'array of booleans
				Dim Bools(UBound(List)) As Boolean
				For Cnt As Integer = 0 To UBound(List)
					If List(Cnt) = "0" Then
						Bools(Cnt) = False
					Else
						Bools(Cnt) = True
					End If
				Next
				Value = Bools
			Case Else
				Value = List
		End Select
	End Sub

	Public Function StringFromListValue(Optional ByVal Separator As String = "|") As String
		Dim StrB As New System.Text.StringBuilder
		' A non-array Value yields "". This is the result for a freshly built ListArray option,
		' whose Value is a single Boolean.
		If TypeOf Value Is Array Then
			Select Case Type
				Case OptionType.ListArray
					' Booleans are written as 1 or 0, the form SetListValueFromString reads back,
					' so {True, False} gives "1|0".
					If Value(0) = True Then StrB.Append("1") Else StrB.Append("0")
					For Cnt As Integer = 1 To UBound(Value)
						If Value(Cnt) = True Then StrB.Append(Separator & "1") Else StrB.Append(Separator & "0")
					Next
				Case Else 'List
					StrB.Append(Value(0))
					For Cnt As Integer = 1 To UBound(Value)
						StrB.Append(Separator & Value(Cnt))
					Next
			End Select
			Return StrB.ToString
		Else
			Return ""
		End If
	End Function


	Public Function StringFromBooleanValue() As String
		Select Case Type
			Case OptionType.TrueFalse
				If Value = True Then
					Return "True"
				Else
					Return "False"
				End If
			' Every type other than TrueFalse is reported as Yes or No.
			Case Else 'YesNo
				If Value = True Then
					Return "Yes"
				Else
					Return "No"
				End If
		End Select
	End Function

	Public Sub SetBooleanValueFromString(ByVal InitString As String)
		' The comparison is case-insensitive. Only yes, y, t and true give True, so "No", "1" or
		' "" all give False.
		Select Case InitString.ToLower
			Case "yes", "y", "t", "true"
				Value = True
			Case Else
				Value = False
		End Select
	End Sub

End Class
