Imports Xunit

' The issue-17 windows: the floater, the working window and the Groups view, through frmMain as the
' program made it.
<Collection("Main window")>
Public Class WindowTests
    Private ReadOnly W As MainWindow

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        W.Reset()
    End Sub

    <Fact>
    Public Sub FloaterShowsItsButtonsWhereTheUserPutIt()
        Dim F = CType(W.Value("floater"), GCA5.frmFloater)
        W.Run(Sub()
                  If Not F.Visible Then W.Form.menuToolsFloater.PerformClick()
                  F.Location = New Point(300, 400)
              End Sub)
        Assert.Equal(New Point(300, 400), W.Run(Function() W.Form.WindowsConfig.FloaterLocation))
        Dim Buttons = W.Run(Function() F.Controls(0).Controls(0).Controls.Cast(Of Control).Select(Function(b) F.RectangleToClient(b.RectangleToScreen(b.ClientRectangle))).ToList)
        Assert.Equal(4, Buttons.Count)
        Assert.All(Buttons, Sub(b) Assert.True(W.Run(Function() F.ClientRectangle.Contains(b)), b.ToString))
        ' Made again, as at the next start, it opens there.
        Assert.Equal(New Point(300, 400), W.Run(Function() New GCA5.frmFloater().Location))
        W.Run(Sub() W.Form.menuToolsFloater.PerformClick())
    End Sub

End Class
