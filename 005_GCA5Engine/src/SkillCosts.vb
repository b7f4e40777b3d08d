' Describes how a skill type's point cost and level bonus grow step by step. The slash-separated
' Costs and Adds strings are parsed into level tables. The difference between the last two entries
' of each table is kept, so LevelCost and LevelAdds can extrapolate linearly past the end of the
' table, and ReturnStepForCost inverts the cost table. The tables are rebuilt when Costs or Adds
' is assigned through its property, by NewTagList after it sets the fields directly, or by
' CalcValues. XMLRead and XMLWrite store the definition as a skilltype element, and equality
' depends on Name alone.
Imports System.Xml

<Serializable()> _
Public Class SkillCosts
    Implements IEquatable(Of SkillCosts)
    Private pName As String
    Private pBaseAdj As Integer
    Private pCosts As String
    Private pAdds As String
    Private pDefaultStat As String
    ''' <summary>
    ''' Set to the first entry of the cost table whenever the table is rebuilt. A value assigned
    ''' through the setter lasts only until the next rebuild.
    ''' </summary>
    Private pMinCost As Double
    ''' <summary>
    ''' The difference between the last two cost entries, used to extrapolate costs beyond the
    ''' table.
    ''' </summary>
    Private pCostDiff As Double
    Private pAddDiff As Integer
    Private pZeroPointsOkay As Boolean
    Private pSubZero As Boolean
    Private pRelName As String
    ''' <summary>
    ''' Filled from index 1 by the parser. Element 0 is never written and stays 0, which matters for
    ''' single-entry lists.
    ''' </summary>
    Private pLevelCosts() As Double
    ''' <summary>
    ''' Parsed from Adds in the same way, with entries from index 1 and element 0 left at 0.
    ''' </summary>
    Private pLevelAdds() As Integer

    Public Property AddDiff() As Integer
        Get
            Return pAddDiff
        End Get
        Set(ByVal value As Integer)
            pAddDiff = value
        End Set
    End Property

    Public Property Adds() As String
        Get
            Return pAdds
        End Get
        Set(ByVal Value As String)
            ' Assigning Adds recomputes both the adds table and the extrapolation step from the
            ' new string immediately.
            pAdds = Value
            SetLevelAdds()
            SetAddsDiff()
        End Set
    End Property
    ''' <summary>
    ''' Base and BaseAdj read and write the same field, so the two names are interchangeable.
    ''' </summary>
    Public Property Base() As Integer
        Get
            Return pBaseAdj
        End Get
        Set(ByVal Value As Integer)
            pBaseAdj = Value
        End Set
    End Property
    Public Property BaseAdj() As Integer
        Get
            Return pBaseAdj
        End Get
        Set(ByVal Value As Integer)
            pBaseAdj = Value
        End Set
    End Property

    Public Property CostDiff() As Double
        Get
            Return pCostDiff
        End Get
        Set(ByVal value As Double)
            pCostDiff = value
        End Set
    End Property


    Public Property Costs() As String
        Get
            Return pCosts
        End Get
        Set(ByVal Value As String)
            ' The order matters: SetMinCost and SetCostDiff read pLevelCosts, so the table must be
            ' rebuilt before either runs.
            pCosts = Value
            SetLevelCosts()
            SetMinCost()
            SetCostDiff()
        End Set
    End Property

    Public Property DefaultStat() As String
        Get
            Return pDefaultStat
        End Get
        Set(ByVal Value As String)
            pDefaultStat = Value
        End Set
    End Property
    Public Property MinCost() As Double
        Get
            Return pMinCost
        End Get
        Set(ByVal Value As Double)
            pMinCost = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return pName
        End Get
        Set(ByVal Value As String)
            pName = Value
        End Set
    End Property
    Public Property RelName() As String
        Get
            Return pRelName
        End Get
        Set(ByVal Value As String)
            pRelName = Value
        End Set
    End Property
    Public Property SubZero() As Boolean
        Get
            Return pSubZero
        End Get
        Set(ByVal Value As Boolean)
            pSubZero = Value
        End Set
    End Property
    Public Property ZeroPointsOkay() As Boolean
        Get
            Return pZeroPointsOkay
        End Get
        Set(ByVal Value As Boolean)
            pZeroPointsOkay = Value
        End Set
    End Property
    ''' <summary>
    ''' ReDim to index 1 gives each table two zero entries, so LevelCost, LevelAdds and SetCostDiff
    ''' have valid indexes before anything is parsed. The default Costs and Adds strings are not
    ''' parsed until CalcValues runs or the properties are assigned.
    ''' </summary>
    Public Sub New()
        pName = "Blank"
        pBaseAdj = 0
        pCosts = "0"
        pAdds = "1"
        pDefaultStat = "DX"
        pMinCost = 0
        pCostDiff = 0
        pAddDiff = 0
        pZeroPointsOkay = False
        pSubZero = False
        pRelName = ""
        ReDim pLevelCosts(1)
        ReDim pLevelAdds(1)
    End Sub
    ''' <summary>
    ''' Rebuilds everything derived from Costs and Adds, in the order the dependencies require. Call
    ''' it after changing pCosts or pAdds without going through the property setters.
    ''' </summary>
    Public Sub CalcValues()
        SetLevelCosts()
        SetMinCost()
        SetCostDiff()
        SetLevelAdds()
        SetAddsDiff()
    End Sub
    ''' <summary>
    ''' Inside the table, returns the stored bonus; beyond it, continues from the last entry by
    ''' AddDiff per level. For example, Adds "1/2/3" gives entries 1, 2, 3 and AddDiff 1, so level 5
    ''' returns 3 + (5 - 3) * 1 = 5.
    ''' </summary>
    Public Function LevelAdds(ByVal RequestedLevel As Integer) As Integer
        Dim UB As Integer = UBound(pLevelAdds)
        If RequestedLevel <= UB Then
            LevelAdds = pLevelAdds(RequestedLevel)
        Else
            LevelAdds = pLevelAdds(UB) + (RequestedLevel - UB) * pAddDiff
        End If
    End Function
    ''' <summary>
    ''' Uses the same scheme for costs. For example, Costs "1/2/4/8" puts 1, 2, 4, 8 at steps 1 to 4
    ''' and gives CostDiff 8 - 4 = 4, so step 6 costs 8 + 2 * 4 = 16.
    ''' </summary>
    Public Function LevelCost(ByVal RequestedStep As Long) As Double
        Dim UB As Integer = UBound(pLevelCosts)
        If RequestedStep <= UB Then
            LevelCost = pLevelCosts(RequestedStep)
        Else
            LevelCost = pLevelCosts(UB) + (RequestedStep - UB) * pCostDiff
        End If
    End Function
    ''' <summary>
    ''' Reads settings from parallel tag-name and tag-value arrays filled by ReturnTagItems, using
    ''' entries from index 1. Blank and unknown tag names are ignored. Fields are set directly,
    ''' bypassing the property setters, so the CalcValues call at the end is what rebuilds the
    ''' tables.
    ''' </summary>
    Public Sub NewTagList(ByVal NewTagData As String)
        Dim Loopc As Integer
        Dim TagName() As String = {""}
        Dim TagData() As String = {""}

        ReturnTagItems(NewTagData, TagName, TagData)
        For Loopc = 1 To UBound(TagName)
            If TagName(Loopc) <> "" Then
                Select Case TagName(Loopc)
                    Case "name"
                        pName = TagData(Loopc)
                    Case "cost", "costs"
                        pCosts = TagData(Loopc)
                    Case "base", "baseadj"
                        pBaseAdj = TagData(Loopc)
                    Case "adds", "stepadds"
                        pAdds = TagData(Loopc)
                    Case "defaultstat", "defstat"
                        pDefaultStat = TagData(Loopc)
                    Case "zeropointsokay"
                        ' "yes" or "true" in any letter case, or any text whose Val is nonzero
                        ' such as "-1", turns the flag on. Anything else, including "no" or an
                        ' empty value, turns it off.
                        Select Case LCase(TagData(Loopc))
                            Case "yes", "true"
                                pZeroPointsOkay = True
                            Case Else
                                pZeroPointsOkay = False
                                If Val(TagData(Loopc)) <> 0 Then
                                    pZeroPointsOkay = True
                                End If
                        End Select
                    Case "subzero"
                        Select Case LCase(TagData(Loopc))
                            Case "yes", "true"
                                pSubZero = True
                            Case Else
                                pSubZero = False
                                If Val(TagData(Loopc)) <> 0 Then
                                    pSubZero = True
                                End If
                        End Select
                    Case "relname"
                        pRelName = TagData(Loopc)
                End Select
            End If
        Next Loopc
        CalcValues()

    End Sub
    ''' <summary>
    ''' Maps a point total back to a step. Zero gives 0, an exact match gives the first matching
    ''' step, a value between entries gives the lower step, and a value above the last entry is
    ''' extrapolated using CostDiff.
    ''' </summary>
    Public Function ReturnStepForCost(ByVal Cost As Double) As Integer

        Dim LoopC As Integer
        Dim LastRealCostLevel As Double
        Dim UB As Integer = UBound(pLevelCosts)

        LastRealCostLevel = pLevelCosts(UB)

        If Cost = 0 Then
            Return 0
        Else
            Dim FirstLevelFound As Integer = 0
            For LoopC = 1 To UB
                If Cost = pLevelCosts(LoopC) Then
                    FirstLevelFound = LoopC
                    Exit For
                End If
            Next LoopC

            ' For example, with Costs "1/2/4/8", a cost of 3 matches no entry. The first entry
            ' above it is 4 at step 3, so step 2 is returned. A cost below the first entry, such
            ' as 0.5, stops at step 1 and returns 0.
            If FirstLevelFound = 0 And Cost < LastRealCostLevel Then
                For LoopC = 1 To UB
                    If Cost < pLevelCosts(LoopC) Then
                        FirstLevelFound = LoopC - 1
                        Exit For
                    End If
                Next LoopC
            End If
            ' With the same table, a cost of 16 gives (16 - 8) / 4 + 4 = 6, which agrees with
            ' LevelCost(6). CInt rounds a fractional result to a whole step.
            If FirstLevelFound = 0 And Cost > LastRealCostLevel Then
                FirstLevelFound = CInt(((Cost - LastRealCostLevel) / pCostDiff) + UB)
            End If
            Return FirstLevelFound
        End If
    End Function
    ''' <summary>
    ''' With a single entry, that value itself is the per-level step, so "1" adds one per level.
    ''' Otherwise the step is the last entry minus the one before it, so "1/2/4" gives 2.
    ''' </summary>
    Private Sub SetAddsDiff()
        Dim Temp() As String = {""}
        Temp = ParseArray(pAdds, "/", ParserMatch.None)
        If UBound(Temp) = 1 Then
            pAddDiff = Val(pAdds)
        Else
            pAddDiff = Val(Temp(UBound(Temp))) - Val(Temp(UBound(Temp) - 1))
        End If
    End Sub
    ''' <summary>
    ''' For a single-entry list the previous element is the unused zero slot, so Costs "2" yields
    ''' CostDiff 2 and each further step costs 2 more.
    ''' </summary>
    Private Sub SetCostDiff()
        Dim UB As Integer = UBound(pLevelCosts)
        pCostDiff = pLevelCosts(UB) - pLevelCosts(UB - 1)
    End Sub

    ''' <summary>
    ''' Val reads only the leading number of each piece, so text that is not numeric becomes 0.
    ''' </summary>
    Private Sub SetLevelAdds()
        Dim Temp() As String = {""}
        Temp = ParseArray(pAdds, "/", ParserMatch.None)
        Dim LoopC As Integer
        Dim UB As Integer = UBound(Temp)
        ReDim pLevelAdds(UB)
        For LoopC = 1 To UB
            pLevelAdds(LoopC) = Val(Temp(LoopC))
        Next
    End Sub
    Private Sub SetLevelCosts()
        Dim Temp() As String = {""}
        Temp = ParseArray(pCosts, "/", ParserMatch.None)
        Dim LoopC As Integer
        Dim UB As Integer = UBound(Temp)
        ReDim pLevelCosts(UB)
        For LoopC = 1 To UB
            pLevelCosts(LoopC) = Val(Temp(LoopC))
        Next
    End Sub
    Private Sub SetMinCost()
        pMinCost = pLevelCosts(1)
    End Sub
    ''' <summary>
    ''' Reads child elements until the closing skilltype element. Each text node is applied to the
    ''' property named by the element opened most recently. Costs and Adds go through their setters,
    ''' so the tables are rebuilt while reading. Unknown elements are skipped, and the function
    ''' returns True in every case.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        'Reader is positioned at opening "SkillType" element
        Dim CurElem As String = ""

        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    CurElem = Reader.Name
                Case XmlNodeType.Text
                    Dim DataValue As String = Reader.Value
                    Select Case CurElem
                        Case "name"
                            Name = DataValue
                        Case "costs"
                            Costs = DataValue
                        Case "baseadj"
                            BaseAdj = Val(DataValue)
                        Case "adds"
                            Adds = DataValue
                        Case "defaultstat"
                            DefaultStat = DataValue
                        Case "relname"
                            RelName = DataValue
                        Case "zeropointsokay"
                            ' Only the exact text "0" means false. This matches XMLWrite, which
                            ' writes "-1" or "0".
                            If DataValue = "0" Then
                                ZeroPointsOkay = False
                            Else
                                ZeroPointsOkay = True
                            End If
                        Case "subzero"
                            If DataValue = "0" Then
                                SubZero = False
                            Else
                                SubZero = True
                            End If
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = "skilltype" Then
                        Exit Do
                    End If
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Writes the same element names that XMLRead accepts. MinCost, CostDiff and AddDiff are not
    ''' stored, because reading Costs and Adds rebuilds them.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("skilltype")
        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("costs", Costs)
        Writer.WriteElementString("baseadj", BaseAdj)
        Writer.WriteElementString("adds", Adds)
        Writer.WriteElementString("defaultstat", DefaultStat)
        Writer.WriteElementString("relname", RelName)
        If ZeroPointsOkay Then
            Writer.WriteElementString("zeropointsokay", "-1")
        Else
            Writer.WriteElementString("zeropointsokay", "0")
        End If
        If SubZero Then
            Writer.WriteElementString("subzero", "-1")
        Else
            Writer.WriteElementString("subzero", "0")
        End If
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Two instances count as equal when their Names match; costs and the other settings are not
    ''' compared.
    ''' </summary>
    Public Function Equals(ByVal other As SkillCosts) As Boolean Implements IEquatable(Of SkillCosts).Equals
        Equals = False
        If Name = other.Name Then
            Equals = True
        End If
    End Function
End Class
