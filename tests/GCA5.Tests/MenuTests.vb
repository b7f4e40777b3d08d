Imports GCA5Engine
Imports Xunit

<Collection("Main window")>
Public Class MenuTests
    Private ReadOnly W As MainWindow

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
    End Sub

    ''' <summary>Clicks the items on the window's thread; a timer closes each modal dialog they open. Returns the dialogs, "type:caption;".</summary>
    Private Function Click(ParamArray Names() As String) As String
        Dim Items = Names.Select(Function(n) CType(W.Value(n), ToolStripItem)).ToArray
        Return W.Run(Function()
                         Dim Seen As New Text.StringBuilder
                         Using T As New Timer With {.Interval = 200}
                             AddHandler T.Tick, Sub()
                                                    Seen.Append("[t" & String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(x) x.Name & x.Modal & x.Visible)) & "]")
                                                    For Each F In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList
                                                        Seen.Append(F.GetType.Name & ":" & F.Text & ";")
                                                        F.DialogResult = DialogResult.Cancel
                                                    Next
                                                End Sub
                             T.Start()
                             For Each I In Items
                                 I.PerformClick()
                             Next
                         End Using
                         Return Seen.ToString
                     End Function)
    End Function

    <Fact>
    Public Sub Explore()
        W.Run(Sub() AddHandler Application.ThreadException, Sub(o, e) IO.File.AppendAllText("/tmp/mt/out.txt", "THREADEXC " & e.Exception.ToString & vbLf))
        For Each n In IO.File.ReadAllLines("/tmp/mt/items.txt")
            Dim s As String
            Dim cnt As Integer = 0
            Dim it0 = CType(W.Value(n), ToolStripItem)
            W.Run(Sub() AddHandler it0.Click, Sub() cnt += 1)
            Try
                s = Click(n)
            Catch ex As Exception
                s = "EXC " & ex.ToString
            End Try
            Dim it = CType(W.Value(n), ToolStripItem)
            IO.File.AppendAllText("/tmp/mt/out.txt", n & " [" & W.Run(Function() it.Enabled & "," & it.Available & "," & (it.Owner IsNot Nothing AndAlso it.Owner.Enabled)) & "] clicks=" & cnt & " => " & s & vbLf)
        Next
    End Sub
End Class
