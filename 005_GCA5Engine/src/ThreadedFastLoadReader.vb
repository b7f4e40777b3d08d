''' <summary>
''' Progress report of a fast load (a line for the work log).
''' </summary>
Public Delegate Sub FastLoadWorkReport(ByVal Message As String)

''' <summary>
''' Rebuilds a library's traits or modifiers from their block of the fast index (written by
''' GCALibrary.WriteFastFileIndex) on a thread of its own: 9 lines per trait (name, nameext,
''' type, idkey, icon, symbols, category, file position and length of its tag list in the fast
''' file), 5 per modifier (idkey, name, nameext, group, tag list).
''' </summary>
Public Class ThreadedFastLoadReader

    Private MyOwner As GCALibrary
    Private MyItemType As LibraryItemType
    Private MyCount As Integer
    Private MyLineCount As Long
    Private MyLines() As String
    Private MyReport As FastLoadWorkReport

    Public Sub New(ByVal Owner As GCALibrary, ByVal ItemType As LibraryItemType, ByVal Count As Integer, ByVal LineCount As Long, ByVal Lines() As String, ByVal Report As FastLoadWorkReport)
        MyOwner = Owner
        MyItemType = ItemType
        MyCount = Count
        MyLineCount = LineCount
        MyLines = Lines
        MyReport = Report
    End Sub

    Private Function LineAt(ByVal Index As Long) As String
        If MyLines Is Nothing OrElse Index > UBound(MyLines) Then Return ""
        Return MyLines(Index)
    End Function

    ''' <summary>
    ''' A tag list from the fast files with the line breaks that WriteFastFile(Index) escaped made real again.
    ''' </summary>
    Friend Shared Function RestoreLineBreaks(ByVal Tags As String) As String
        ReplaceAll(Tags, "<CRLF>", vbCrLf)
        ReplaceAll(Tags, "<CR>", vbCr)
        ReplaceAll(Tags, "<LF>", vbLf)
        Return Tags
    End Function

    Public Sub ProcessLinesThread()
        Dim Base As Long
        If MyItemType = LibraryItemType.Traits Then
            For i As Integer = 0 To MyCount - 1
                Base = CLng(i) * 9
                Dim t As New SystemTrait
                t.Owner = MyOwner
                t.Name = LineAt(Base)
                t.NameExt = LineAt(Base + 1)
                t.ItemType = CInt(Val(LineAt(Base + 2)))
                t.IDKey = CLng(Val(LineAt(Base + 3)))
                t.BuildIcon = CInt(Val(LineAt(Base + 4)))
                t.FilePos = CLng(Val(LineAt(Base + 7)))
                t.TagListLength = CInt(Val(LineAt(Base + 8)))
                t.NewTagList(RestoreLineBreaks(t.ReturnFastFileTagList().TrimEnd(ChrW(0), vbCr, vbLf)), "")
                t.Name = LineAt(Base)
                t.NameExt = LineAt(Base + 1)
                t.Category = LineAt(Base + 6)
                For Each Symbol As String In LineAt(Base + 5).Split(","c)
                    If Symbol <> "" AndAlso Not t.SymbolNames.Contains(Symbol) Then t.SymbolNames.Add(Symbol, Symbol)
                Next
                SyncLock MyOwner.Items
                    MyOwner.Items.Add(t)
                End SyncLock
            Next
            If MyReport IsNot Nothing Then MyReport(MyCount & " traits read.")
        Else
            For i As Integer = 0 To MyCount - 1
                Base = CLng(i) * 5
                Dim m As New GCAModifier
                m.Owner = MyOwner
                m.NewTagList(RestoreLineBreaks(LineAt(Base + 4)), "")
                m.IDKey = CLng(Val(LineAt(Base)))
                m.Name = LineAt(Base + 1)
                m.NameExt = LineAt(Base + 2)
                m.Group = LineAt(Base + 3)
                SyncLock MyOwner.Mods
                    MyOwner.Mods.Add(m, m.SysCollectionKey)
                End SyncLock
            Next
            If MyReport IsNot Nothing Then MyReport(MyCount & " modifiers read.")
        End If
    End Sub

End Class
