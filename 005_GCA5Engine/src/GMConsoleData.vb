' Holds three small serializable data types for the GM console: a titled set of trait list types
' shown as one block, the settings that steer card duplication, and one recorded die roll with its
' time. The list and roll types each take a unique numeric id when constructed and expose it as a
' prefixed string key. Their CopyTo copies content but never that id, so a copy keeps its own
' identity. Their XMLRead expects the reader placed on their own opening element and returns at
' the matching end element.
Imports System.Xml
Imports System.Math
Imports System.Drawing
Imports GCA5Engine.modTools
Imports GCA5Engine.modHelperFunctions

#Region "Column Stuff"
<System.Serializable()> Public Class GMConsoleItemTraitList
    Public Property Title As String = ""
    ''' <summary>
    ''' Assigned once at construction and never copied by CopyTo or read from XML, so each instance
    ''' keeps its own id for the life of the object.
    ''' </summary>
    Private MyIDKey As Long = modHelperFunctions.UniqueLong()
    ''' <summary>
    ''' Items are trait list type values stored as integers; they are written to XML as names and
    ''' turned back into values on read.
    ''' </summary>
    Public Property ListTypes As New Collection

#Region "Accessors"
    Public ReadOnly Property IDKey As Long
        Get
            Return MyIDKey
        End Get
    End Property
    ''' <summary>
    ''' The "list" prefix keeps these keys apart from the "roll" keys built by GMConsoleRoll, even
    ''' if the ids were equal.
    ''' </summary>
    Public ReadOnly Property CollectionKey As String
        Get
            Return "list" & MyIDKey
        End Get
    End Property
#End Region

#Region "Functions"
    ''' <summary>
    ''' Gives the target a fresh collection rather than sharing this one, so later changes to either
    ''' list do not affect the other. The target's IDKey is left unchanged.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As GMConsoleItemTraitList)
        Dim c As Integer
        Target.Title = Me.Title
        Target.ListTypes = New Collection
        ' The loop variable is an Integer, so each stored item is converted to Integer as it is
        ' read out.
        For Each c In Me.ListTypes
            Target.ListTypes.Add(c)
        Next
    End Sub
#End Region

#Region "XML"
    ''' <summary>
    ''' Tracks the name of the most recent element in CName and assigns each text node to the
    ''' property for that name. Element names other than title and listtypes are ignored.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean
        Dim CName As String = ""
        Dim CData As String
        Dim i As Integer

        While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    CName = Reader.Name
                Case XmlNodeType.Text
                    CData = Reader.Value
                    Select Case CName
                        Case "title"
                            Me.Title = CData
                        Case "listtypes"
                            ' An empty element produces no text node, and empty text is skipped as
                            ' well, so in both cases the ListTypes already held stays as it is.
                            If CData <> "" Then
                                Dim arr() As String = ParseArray(CData, ",", ParserMatch.None)
                                ' The old contents are replaced, not merged, once a non-empty list
                                ' is found.
                                Me.ListTypes = New Collection
                                For i = 1 To UBound(arr)
                                    Me.ListTypes.Add(GetListToUseFromName(arr(i)))
                                Next
                            End If
                    End Select
                Case XmlNodeType.EndElement
                    ' Reading stops at this block's own end tag, leaving the reader there for the
                    ' caller to carry on.
                    If Reader.Name = "consoleblocktraitlist" Then
                        Exit While
                    End If
            End Select
        End While
        Return True
    End Function
    ''' <summary>
    ''' Writes a single consoleblocktraitlist element. XMLRead reads this same layout back.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        Dim s As String
        Dim i As Integer
        Writer.WriteStartElement("consoleblocktraitlist")
        Writer.WriteElementString("title", Me.Title)

        ' The listtypes element is left out when there is no collection. On read, the object then
        ' keeps its default list.
        If Not Me.ListTypes Is Nothing Then
            s = ""
            ' Builds a comma-separated list with no leading comma. For example, two types give
            ' "NameA,NameB", and an empty collection gives an empty listtypes element.
            For Each i In Me.ListTypes
                If s = "" Then
                    s = ReturnListNameNew(i)
                Else
                    s &= "," & ReturnListNameNew(i)
                End If
            Next
            Writer.WriteElementString("listtypes", s)
        End If

        Writer.WriteEndElement()
    End Sub
#End Region
End Class
''' <summary>
''' Settings read by GMConsoleManager.DuplicateCard. By default it makes one copy, placed right
''' after the original, with its adjustments and rolls cleared.
''' </summary>
<System.Serializable()> Public Class DuplicationRules
    Public Property DuplicateCount As Integer = 1
    ''' <summary>
    ''' The %name%, %fullname%, %player%, %num% and %count% tokens are filled in per copy. %num% is
    ''' the copy's 1-based index, and %count% is DuplicateCount.
    ''' </summary>
    Public Property DuplicateName As String = "%name% [%num% of %count%]"
    ''' <summary>
    ''' This flag is checked before DuplicateInsertAtFront. If both are false, the copy goes at the
    ''' end, whatever DuplicateInsertAtBack says.
    ''' </summary>
    Public Property DuplicateInsertAfterCurrent As Boolean = True
    Public Property DuplicateInsertAtBack As Boolean = False
    Public Property DuplicateInsertAtFront As Boolean = False
    Public Property ClearHistory As Boolean = True

#Region "Functions"
    Public Sub CopyTo(ByVal Target As DuplicationRules)
        Target.DuplicateCount = Me.DuplicateCount
        Target.DuplicateName = Me.DuplicateName
        Target.DuplicateInsertAfterCurrent = Me.DuplicateInsertAfterCurrent
        Target.DuplicateInsertAtBack = Me.DuplicateInsertAtBack
        Target.DuplicateInsertAtFront = Me.DuplicateInsertAtFront
        Target.ClearHistory = Me.ClearHistory
    End Sub

#End Region
End Class
''' <summary>
''' One die roll result as text: its total, the individual die values and the trait it was rolled
''' for, stamped with the time it was recorded.
''' </summary>
<System.Serializable()> Public Class GMConsoleRoll
#Region "Members"
    Public Property RollTotal As String
    Public Property RollDieValues As String
    Public Property RollTrait As String
    Public Property RollTraitKey As String
    ''' <summary>
    ''' Defaults to the moment the object is created, so a new roll is stamped without being set.
    ''' </summary>
    Private MyChangeApplied As DateTime = Now
    Private MyIDKey As Long = modHelperFunctions.UniqueLong()
#End Region

#Region "Accessors"
    Public Property ChangeApplied As DateTime
        Get
            Return MyChangeApplied
        End Get
        Set(ByVal value As DateTime)
            MyChangeApplied = value
        End Set
    End Property
    Public ReadOnly Property IDKey As Long
        Get
            Return MyIDKey
        End Get
    End Property
    Public ReadOnly Property CollectionKey As String
        Get
            Return "roll" & MyIDKey
        End Get
    End Property
#End Region

#Region "Functions"
    Public Sub CopyTo(ByVal Target As GMConsoleRoll)
        Target.RollTotal = Me.RollTotal
        Target.RollDieValues = Me.RollDieValues
        Target.RollTrait = Me.RollTrait
        Target.RollTraitKey = Me.RollTraitKey
        ' The timestamp is carried over, so a copied roll keeps its original time instead of the
        ' time of copying.
        Target.ChangeApplied = Me.MyChangeApplied
    End Sub
    ''' <summary>
    ''' For example, a total of "12", die values "3+4+5" and trait "ST" give "12=3+4+5 for ST (short
    ''' time on short date)".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = RollString()
        s = "" & s & " (" & TimeString() & ")"
        Return s
    End Function
    ''' <summary>
    ''' Same text as ToString, but the time goes on a second line after a line feed instead of in
    ''' brackets.
    ''' </summary>
    Public Function ToTwoLineString() As String
        Dim s As String = RollString()
        s = "" & s & vbLf & TimeString()
        Return s
    End Function
    Public Function RollString() As String
        Return Me.RollTotal & "=" & Me.RollDieValues & " for " & Me.RollTrait
    End Function
    ''' <summary>
    ''' Both parts use the current culture's short time and short date formats.
    ''' </summary>
    Public Function TimeString() As String
        Return Me.MyChangeApplied.ToShortTimeString() & " on " & Me.MyChangeApplied.ToShortDateString
    End Function

#End Region

#Region "XML"
    Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean
        Dim CName As String = ""
        Dim CData As String

        While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    CName = Reader.Name
                Case XmlNodeType.Text
                    CData = Reader.Value
                    Select Case CName
                        ' If the text does not parse, TryParse sets the timestamp to
                        ' DateTime.MinValue instead of keeping the creation time.
                        Case "changeapplied" : Date.TryParse(CData, MyChangeApplied)
                        Case "rolltotal" : Me.RollTotal = CData
                        Case "rolldievalues" : Me.RollDieValues = CData
                        Case "rolltrait" : Me.RollTrait = CData
                        Case "rolltraitkey" : Me.RollTraitKey = CData
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = "consoleroll" Then
                        Exit While
                    End If
            End Select
        End While
        Return True
    End Function
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        Writer.WriteStartElement("consoleroll")
        ' Written with the current culture's default DateTime format, which XMLRead parses back
        ' with Date.TryParse. A file written under one culture may not parse under another.
        Writer.WriteElementString("changeapplied", Me.MyChangeApplied.ToString)
        Writer.WriteElementString("rolltotal", Me.RollTotal)
        Writer.WriteElementString("rolldievalues", Me.RollDieValues)
        Writer.WriteElementString("rolltrait", Me.RollTrait)
        Writer.WriteElementString("rolltraitkey", Me.RollTraitKey)
        Writer.WriteEndElement()
    End Sub
#End Region

End Class

#End Region
