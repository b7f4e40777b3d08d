' Holds one named bonus class definition: whether it affects levels or points, whether its bonuses
' stack, and optional upto, downto, best and worst expressions kept as text. An instance is filled
' either by parsing a settings string of the form "Name, clauses" in CreateClassFromString, or by
' XMLRead from a bonusclass element. It is written back out by XMLWrite, or by ToString in the
' same text format the parser accepts. The *Value properties evaluate the stored expressions
' through Solver, passing the instance itself, only when they are read. Every constructor calls
' InitializeData before parsing, so clauses that are absent keep their defaults.
Imports System.Xml

<System.Serializable()> Public Class BonusClass

    Public Sub New()
        InitializeData()
    End Sub 'New

    Public Sub New(ByVal SettingsText As String)
        InitializeData()
        CreateClassFromString(SettingsText)
    End Sub 'New

    ''' <summary>
    ''' CType throws InvalidCastException if Owner is not Nothing and not a GCACharacter.
    ''' </summary>
    Public Sub New(ByVal Owner As Object, ByVal SettingsText As String)
        'Used where we don't have buffer entries, such as a direct submittal through the interface
        InitializeData()
        MyOwner = CType(Owner, GCACharacter)

        CreateClassFromString(SettingsText)
    End Sub 'New

#Region "Structures , enumerations, variables and properties"
    Private MyOwner As GCACharacter 'Reference to parent character
    ''' <summary>
    ''' These are the clause keywords handed to the parser to split the clause phrase; "appliesto"
    ''' is handled as another spelling of "affects".
    ''' </summary>
    Private MyClauses() As String = {"appliesto", "affects", "downto", "stacks", "worst", "best", "upto"}

#Region "Stored values"
    Public Property Name() As String = ""

    Public Property Affects() As BonusClassAffects = BonusClassAffects.Levels
    Public Property Stacks() As Boolean = True
    Public Property UpTo() As String = ""
    Public Property DownTo() As String = ""
    Public Property UptoIsSet() As Boolean = False
    Public Property DowntoIsSet() As Boolean = False
    Public Property Best() As String = ""
    Public Property Worst() As String = ""

#End Region 'Stored values

#Region "Working values"
    Public Property Owner() As GCACharacter
        Get
            Return MyOwner
        End Get
        Set(ByVal Value As GCACharacter)
            MyOwner = Value
        End Set
    End Property

    ''' <summary>
    ''' The name is lowercased, so names that differ only in case give the same key.
    ''' </summary>
    Public ReadOnly Property CollectionKey() As String
        Get
            Return Name.ToLower
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 without calling Solver when Best is empty. Otherwise Int floors the result before
    ''' CInt: 2.7 gives 2, and -2.5 gives -3.
    ''' </summary>
    Public ReadOnly Property BestValue() As Integer
        Get
            If Best = "" Then
                Return 0
            End If
            Return CInt(Int(Solver(Best, Me)))
        End Get
    End Property

    Public ReadOnly Property WorstValue() As Integer
        Get
            If Worst = "" Then
                Return 0
            End If
            Return CInt(Int(Solver(Worst, Me)))
        End Get
    End Property

    ''' <summary>
    ''' Returns the unrounded Double. An empty UpTo also yields 0, so UptoIsSet is what tells an
    ''' unset limit from a literal 0.
    ''' </summary>
    Public ReadOnly Property UptoValue() As Double
        Get
            If UpTo = "" Then
                Return 0
            End If
            Return Solver(UpTo, Me)
        End Get
    End Property

    Public ReadOnly Property DowntoValue() As Double
        Get
            If DownTo = "" Then
                Return 0
            End If
            Return Solver(DownTo, Me)
        End Get
    End Property

#End Region 'Working values

#End Region 'Structures , enumerations, variables and properties

#Region "Subs, functions, procedures, etc."

#Region "Creation and startup"
    Private Sub InitializeData()
        MyOwner = Nothing
        Name = ""
        Affects = BonusClassAffects.Levels
        Stacks = True
        UpTo = ""
        DownTo = ""
        UptoIsSet = False
        DowntoIsSet = False
        Best = ""
        Worst = ""
    End Sub

    ''' <summary>
    ''' Returns False only when the comma split fails, and in that case no property has been
    ''' changed. Affects and Stacks are always reassigned, but UpTo, DownTo, Best and Worst are only
    ''' assigned when their clause is non-blank. Calling this on an already filled instance
    ''' therefore keeps those old values when the clauses are missing.
    ''' </summary>
    Public Function CreateClassFromString(ByVal SettingsText As String) As Boolean

        Dim ClassText As String = ""
        Dim CParseBuffer As String = ""
        Dim P As Parser
        Dim ParsedValues() As String
        Dim StacksString As String = ""
        Dim BestString As String = ""
        Dim WorstString As String = ""
        Dim UptoString As String = ""
        Dim DowntoString As String = ""
        Dim AffectsString As String = ""
        Dim AppliesString As String = ""

        P = New Parser
        'Format is: Name, clauses
        ParsedValues = ParseArray(SettingsText, ",", ParserMatch.BracesParensQuotes)
        ' Fields are read at indices 1 and 2, so UBound must be exactly 2, meaning one top-level
        ' comma. For example, "Combat, affects points stacks no" splits into "Combat" and "affects
        ' points stacks no".
        If UBound(ParsedValues) <> 2 Then
            Notify("BonusClass creation error: Use a comma to separate Class Name from clauses phrase, but don't use commas between the clauses", Priority.Red)
            Notify("Class definition given: " & SettingsText, Priority.Blue)
            Return False
        End If
        ClassText = ParsedValues(1)
        CParseBuffer = ParsedValues(2)
        RemoveQuotes(ClassText)
        RemoveBraces(ClassText)
        Name = ClassText.Trim

        P.MultiLongParseWithMatching(CParseBuffer, MyClauses, ParserMatch.BracesParensQuotes)
        ' Each clause keyword maps to a Collection, and only its first item (index 1) is read
        ' below.
        Dim ClauseValues As Dictionary(Of String, Collection) = P.MultiLongSepsAndFollowingFields

        If ClauseValues.ContainsKey("") Then
            'This is a problem case..
        End If
        If ClauseValues.ContainsKey("stacks") Then
            StacksString = CType(ClauseValues("stacks")(1), String)
            RemoveQuotes(StacksString)
            RemoveBraces(StacksString)
        End If
        If ClauseValues.ContainsKey("worst") Then
            WorstString = CType(ClauseValues("worst")(1), String)
            RemoveQuotes(WorstString)
            RemoveBraces(WorstString)
        End If
        If ClauseValues.ContainsKey("best") Then
            BestString = CType(ClauseValues("best")(1), String)
            RemoveQuotes(BestString)
            RemoveBraces(BestString)
        End If
        If ClauseValues.ContainsKey("upto") Then
            UptoString = CType(ClauseValues("upto")(1), String)
            RemoveQuotes(UptoString)
            RemoveBraces(UptoString)
        End If
        If ClauseValues.ContainsKey("downto") Then
            DowntoString = CType(ClauseValues("downto")(1), String)
            RemoveQuotes(DowntoString)
            RemoveBraces(DowntoString)
        End If
        If ClauseValues.ContainsKey("affects") Then
            AffectsString = CType(ClauseValues("affects")(1), String)
            RemoveQuotes(AffectsString)
            RemoveBraces(AffectsString)
        End If
        ' This check runs after the affects check and overwrites AffectsString, so when both
        ' clauses appear, appliesto wins.
        If ClauseValues.ContainsKey("appliesto") Then
            AffectsString = CType(ClauseValues("appliesto")(1), String)
            RemoveQuotes(AffectsString)
            RemoveBraces(AffectsString)
        End If
        'Check for double best and worst calculations
        If BestString <> "" AndAlso WorstString <> "" Then
            'This is a problem case
            Notify("BonusClass creation error: Can't use both 'best' and 'worst' clauses. Just 'best' will be used in this case.", Priority.Red)
            Notify("Class definition given: " & SettingsText, Priority.Blue)
            ' Clearing Worst here means Best is the one kept.
            WorstString = ""
        End If
        ' Only "points", in any case, selects Points; a missing clause or any other word gives
        ' Levels.
        Select Case AffectsString.ToLower
            Case "points"
                Affects = BonusClassAffects.Points
            Case Else
                Affects = BonusClassAffects.Levels
        End Select
        ' Only "no" or "false" turn stacking off. "stacks 0" or a missing clause both leave Stacks
        ' True.
        Select Case StacksString.ToLower
            Case "no", "false"
                Stacks = False
            Case Else
                Stacks = True
        End Select
        ' The IsSet flags are raised only here, when the trimmed text is non-blank.
        If UptoString.Trim <> "" Then
            UpTo = UptoString.Trim
            UptoIsSet = True
        End If
        If DowntoString.Trim <> "" Then
            DownTo = DowntoString.Trim
            DowntoIsSet = True
        End If
        If BestString.Trim <> "" Then
            Best = BestString.Trim
        End If
        If WorstString.Trim <> "" Then
            Worst = WorstString.Trim
        End If
        Return True
    End Function

    ''' <summary>
    ''' Owner is copied as a reference, so the source and the target point at the same character.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As BonusClass)
        'Copies this class' values to its target
        Target.Owner = MyOwner
        Target.Name = Name
        Target.Affects = Affects
        Target.Stacks = Stacks
        Target.UpTo = UpTo
        Target.DownTo = DownTo
        Target.UptoIsSet = UptoIsSet
        Target.DowntoIsSet = DowntoIsSet
        Target.Best = Best
        Target.Worst = Worst
    End Sub

#End Region 'Creation and startup

#Region "File I/O and copy functions"
    ''' <summary>
    ''' Reads until the closing bonusclass tag. Each text node is assigned to the most recently
    ''' opened element name, compared case-sensitively, and unknown names are ignored. Elements that
    ''' are missing leave the current values unchanged, so a fresh instance keeps its defaults.
    ''' </summary>
    Public Function XMLRead(ByVal reader As XmlReader) As Boolean
        Dim LabelName As String = ""
        Dim Value As String
        Dim EleName As String

        While reader.Read

            Select Case reader.NodeType
                Case XmlNodeType.Element
                    LabelName = reader.Name
                Case XmlNodeType.Text
                    Value = reader.Value
                    EleName = LabelName
                    Select Case EleName
                        Case "name"
                            Name = Value
                        Case "affects"
                            Select Case Value
                                Case "points"
                                    Affects = BonusClassAffects.Points
                                Case Else
                                    Affects = BonusClassAffects.Levels
                            End Select
                        Case "stacks"
                            Select Case Value
                                ' Only "0" means False, which pairs with XMLWrite writing "-1" for
                                ' True; any other text reads as True.
                                Case "0"
                                    Stacks = False
                                Case Else
                                    Stacks = True
                            End Select
                        Case "upto"
                            UpTo = Value
                        Case "downto"
                            DownTo = Value
                        Case "uptoisset"
                            Select Case Value
                                Case "0"
                                    UptoIsSet = False
                                Case Else
                                    UptoIsSet = True
                            End Select
                        Case "downtoisset"
                            Select Case Value
                                Case "0"
                                    DowntoIsSet = False
                                Case Else
                                    DowntoIsSet = True
                            End Select
                        Case "best"
                            Best = Value
                        Case "worst"
                            Worst = Value
                    End Select
                Case System.Xml.XmlNodeType.EndElement
                    If reader.Name = "bonusclass" Then
                        Exit While
                    End If
            End Select
        End While

        Return True
    End Function

    ''' <summary>
    ''' Booleans are written as "-1" and "0", and empty expressions are left out entirely.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        'Sub-element of character.

        Writer.WriteStartElement("bonusclass")
        Writer.WriteElementString("name", Name)
        If Affects = BonusClassAffects.Points Then
            Writer.WriteElementString("affects", "points")
        Else
            Writer.WriteElementString("affects", "levels")
        End If
        If Stacks = True Then
            Writer.WriteElementString("stacks", "-1")
        Else
            Writer.WriteElementString("stacks", "0")

        End If
        If UpTo <> "" Then
            Writer.WriteElementString("upto", UpTo)
        End If
        If DownTo <> "" Then
            Writer.WriteElementString("downto", DownTo)
        End If
        ' uptoisset is written only when UpTo is non-empty and the flag is True. On reading, an
        ' absent element leaves the flag at False on a fresh instance.
        If UpTo <> "" Then
            If UptoIsSet = True Then
                Writer.WriteElementString("uptoisset", "-1")
            End If
        End If
        If DownTo <> "" Then
            If DowntoIsSet = True Then
                Writer.WriteElementString("downtoisset", "-1")
            End If
        End If
        If Best <> "" Then
            Writer.WriteElementString("best", Best)
        End If
        If Worst <> "" Then
            Writer.WriteElementString("worst", Worst)
        End If
        'close up
        Writer.WriteEndElement()
    End Sub

#End Region 'File I/O and copy functions

    ''' <summary>
    ''' Builds text that CreateClassFromString can parse back. For example, Name "Combat", Points,
    ''' Stacks False and Best "3" give "Combat, affects points stacks no best 3". Upto and downto
    ''' are emitted only when their IsSet flags are True.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim NewString As String = ""
        NewString &= Name & ","
        If Affects = BonusClassAffects.Points Then
            NewString &= " affects points"
        Else
            NewString &= " affects levels"
        End If
        If Not Stacks Then NewString &= " stacks no"
        If Me.Best <> "" Then
            NewString &= " best " & Best
        End If
        If Me.Worst <> "" Then
            NewString &= " worst " & Worst
        End If
        If UptoIsSet Then NewString &= " upto " & Me.UpTo
        If DowntoIsSet Then NewString &= " downto " & Me.DownTo

        Return NewString
    End Function
#End Region 'Subs, functions, procedures, etc.

End Class 'BonusClass
