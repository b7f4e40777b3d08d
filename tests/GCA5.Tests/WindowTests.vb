Imports Xunit

' The floater, the working window and the Groups view, through frmMain as the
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

    ''' <summary>Gives the window the X input focus (PointerRoot for 1), as a click does under a window
    ''' manager: Mono's ActiveForm is the window that holds it.</summary>
    Private Shared Sub XFocus(ByVal Window As IntPtr)
        Const Hidden = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
        Dim X = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms")
        Dim SetFocus = X.GetMethod("XSetInputFocus", Hidden)
        SetFocus.Invoke(Nothing, {X.GetField("DisplayHandle", Hidden).GetValue(Nothing), Window, [Enum].ToObject(SetFocus.GetParameters(2).ParameterType, 1), IntPtr.Zero})
    End Sub

    <Fact>
    Public Sub WorkingWindowClosesAfterRandomCharacters()
        W.DialogAction = Sub(F)
                             Dim R = CType(F, GCA5.frmRandomChar)
                             R.numCount.Value = 3
                             XFocus(R.Handle)
                             R.btnOK.PerformClick()
                         End Sub
        Dim Chars = W.Run(Function() W.Form.Sys.Characters.Count)
        W.Call("RandomCharacter", True)
        W.Run(Sub() XFocus(New IntPtr(1)))
        Assert.Equal(Chars + 3, W.Run(Function() W.Form.Sys.Characters.Count))
        Assert.False(W.Run(Function() Application.OpenForms.OfType(Of GCA5.frmWorking).Any(Function(f) f.Visible)))
    End Sub

    <Fact>
    Public Sub GroupsShowTheLibraryGroups()
        Dim Shown = W.Run(Function()
                              W.Form.menuViewGroups.PerformClick()
                              Dim G = Application.OpenForms.OfType(Of GCA5.frmGroups).Last
                              G.Close()
                              Return String.Join("|", Enumerable.Range(0, G.flexGrid.Rows.Count).Select(Function(r) G.flexGrid(r, 1)))
                          End Function)
        Assert.Contains("|Library Groups (2 items)|", Shown)
        ' A library read back from its fast-load files has its group names lower-cased.
        Assert.Contains("|outdoor skills (3 items)|climbing|swimming|survival|", Shown.ToLower)
    End Sub
End Class
