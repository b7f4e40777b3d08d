Imports Xunit
Imports GCA5Engine
<Collection("Engine")>
Public Class TmpTests
    <Fact>
    Public Sub Tmp()
        Dim C As GCACharacter = NewChar()
        Dim s As String = ""
        For Each T As GCATrait In C.Items
            s &= T.FullName & " L=" & T.Level & " S=" & T.Score & " P=" & T.Points & " min=" & T.TagItem("minscore") & vbLf
        Next
        s &= "Total=" & C.TotalPoints
        IO.File.WriteAllText("/tmp/tmp_out.txt", s)
    End Sub
End Class
