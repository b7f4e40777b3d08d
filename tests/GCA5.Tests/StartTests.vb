Imports GCA5Engine
Imports Xunit

<Collection("Main window")>
Public Class StartTests
    Private ReadOnly W As MainWindow

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
    End Sub

    <Fact>
    Public Sub StartOpensNewCharacterOnShippedLibrary()
        Dim Sys = CType(W.Value("Sys"), GCASystem)
        Assert.Equal("", String.Join("|", W.Dialogs) & String.Join("|", W.Errors))
        Assert.True(W.Run(Function() W.Form.Visible))
        Assert.Equal(1, W.Run(Function() Sys.Characters.Count))
    End Sub
End Class
