''' <summary>
''' Keeps an ordered list of distinct footnote texts and turns each position into a display marker.
''' Add returns the marker for a text, reusing the earlier position when the same text was added
''' before. FootnoteWithMarker and FootnoteBlock render entries as marker plus text. Symbol writes
''' the index as a number for the default Numeric style, and otherwise draws from the Symbols list
''' that the FootnoteStyle setter fills.
''' </summary>
<System.Serializable()> Public Class FootnoteManager
    Private pFootnoteStyle As FootnoteMarkerStyle = FootnoteMarkerStyle.Numeric
    Public Property FootnoteStyle As FootnoteMarkerStyle
        Get
            Return pFootnoteStyle
        End Get
        Set(ByVal value As FootnoteMarkerStyle)
            pFootnoteStyle = value
            SetSymbols()
        End Set
    End Property

    ''' <summary>
    ''' Both are 1-based Visual Basic Collections, so a footnote's position starts at 1 and is the
    ''' index passed to Symbol, Footnote and FootnoteWithMarker.
    ''' </summary>
    Private Footnotes As New Collection
    Private Symbols As New Collection

    ''' <summary>
    ''' Initializes the footnote system
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Rebuilds the marker list each time the style changes. Any style other than Alpha, Numeric
    ''' included, gets the five typographic symbols.
    ''' </summary>
    Private Sub SetSymbols()
        Select Case pFootnoteStyle
            Case FootnoteMarkerStyle.Alpha
                Symbols.Clear()
                Symbols.Add("A")
                Symbols.Add("B")
                Symbols.Add("C")
                Symbols.Add("D")
                Symbols.Add("E")
                Symbols.Add("F")
                Symbols.Add("G")
                Symbols.Add("H")
                Symbols.Add("I")
                Symbols.Add("J")
                Symbols.Add("K")
                Symbols.Add("L")
                Symbols.Add("M")
                Symbols.Add("N")
                Symbols.Add("O")
                Symbols.Add("P")
                Symbols.Add("Q")
                Symbols.Add("R")
                Symbols.Add("S")
                Symbols.Add("T")
                Symbols.Add("U")
                Symbols.Add("V")
                Symbols.Add("W")
                Symbols.Add("X")
                Symbols.Add("Y")
                Symbols.Add("Z")

            Case Else
                Symbols.Clear()
                Symbols.Add("*")
                Symbols.Add("†")
                Symbols.Add("‡")
                Symbols.Add("§")
                Symbols.Add("¶")
        End Select
    End Sub

    ''' <summary>
    ''' Adds a new footnote to the end of the existing list.
    ''' If the footnote already exists, returns the marker of the existing one.
    ''' </summary>
    Public Function Add(ByVal NewFootnote As String) As String
        Dim Ndx As Integer
        ' A linear scan for equal text, so a repeated footnote is not stored again and gets the
        ' marker of its first position.
        For Ndx = 1 To Footnotes.Count
            If Footnotes(Ndx) = NewFootnote Then
                Return Symbol(Ndx)
            End If
        Next
        Footnotes.Add(NewFootnote)
        Return Symbol(Footnotes.Count)
    End Function

    Public Function Symbol(ByVal Index As Integer) As String
        Dim Ndx1 As Integer
        Dim Ndx2 As Integer
        Dim SymNdx As Integer
        Dim res As String

        Ndx2 = Symbols.Count
        ' Past the end of the list, markers cycle and repeat. With five symbols, index 7 gives
        ' Int(6/5)+1 = 2 copies of symbol 7 Mod 5 = 2, which is two daggers. Index 10 gives Mod 0,
        ' which maps to symbol 5, so two pilcrows. With Alpha, index 28 gives BB.
        If pFootnoteStyle = FootnoteMarkerStyle.Symbol OrElse pFootnoteStyle = FootnoteMarkerStyle.Alpha Then
            If Index <= Ndx2 Then Return Symbols(Index)

            Ndx1 = Int((Index - 1) / Ndx2) + 1

            SymNdx = Index Mod Ndx2
            If SymNdx = 0 Then SymNdx = Ndx2
            res = Symbols(SymNdx)
            Return StrDup(Ndx1, res)
        Else
            Return Index.ToString()
        End If
    End Function

    ''' <summary>
    ''' Empty the footnote list; restart
    ''' </summary>
    Public Sub Clear()
        ' Only the text list is reset; the style and marker list stay, so the next Add gets the
        ' first marker again.
        Footnotes = New Collection
    End Sub

    Public Function Count() As Integer
        Return Footnotes.Count
    End Function

    Public Function Footnote(ByVal Index As Integer) As String
        If Index < 1 Then Return ""
        If Index > Footnotes.Count Then Return ""
        Return Footnotes(Index)
    End Function

    Public Function FootnoteWithMarker(ByVal Index As Integer, Optional ByVal MarkerEnclosure As FootnoteEnclosureStyle = FootnoteEnclosureStyle.None) As String
        Dim Res As String = ""

        ' Out-of-range indexes return an empty string. The marker is joined to the text with a
        ' non-breaking space, ChrW(160), so the two are not split across a line.
        If Index < 1 Then Return ""
        If Index > Footnotes.Count Then Return ""
        Res = Symbol(Index)
        Select Case MarkerEnclosure
            Case FootnoteEnclosureStyle.Braces
                Res = "{" & Symbol(Index) & "}"
            Case FootnoteEnclosureStyle.Brackets
                Res = "[" & Symbol(Index) & "]"
            Case FootnoteEnclosureStyle.Parens
                Res = "(" & Symbol(Index) & ")"
        End Select
        Res = Res & ChrW(160) & Footnotes(Index)
        Return Res
    End Function


    Public Function FootnoteBlock(
                Optional ByVal Separator As String = vbCrLf,
                Optional ByVal MarkerEnclosure As FootnoteEnclosureStyle = FootnoteEnclosureStyle.None) As String

        Dim SBuilder As New System.Text.StringBuilder
        Dim Ndx As Integer

        ' The separator goes only between entries, never before the first or after the last.
        If Footnotes.Count = 0 Then Return ""
        If Footnotes.Count = 1 Then Return FootnoteWithMarker(1, MarkerEnclosure)
        SBuilder.Append(FootnoteWithMarker(1, MarkerEnclosure))
        For Ndx = 2 To Footnotes.Count
            SBuilder.Append(Separator & FootnoteWithMarker(Ndx, MarkerEnclosure))
        Next
        Return SBuilder.ToString
    End Function

End Class
