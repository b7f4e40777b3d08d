''' <summary>
''' Lists the plugins (enabled and disabled) with a check box each: checked means enabled. On OK
''' each plugin's IsDisabled follows its box and Plugins hands the list back; Canceled otherwise.
''' </summary>
Public Class frmPlugins

    Private MyPlugins As Collection
    Public Property Canceled As Boolean = True

    ''' <summary>The plugins (PluginReference), keyed by class name.</summary>
    Public Property Plugins() As Collection
        Get
            Return MyPlugins
        End Get
        Set(ByVal value As Collection)
            MyPlugins = value
            lstPlugins.Items.Clear()
            If MyPlugins Is Nothing Then Exit Property
            For Each p As PluginReference In MyPlugins
                lstPlugins.Items.Add(p, Not p.IsDisabled)
            Next
        End Set
    End Property

    Private Sub lstPlugins_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstPlugins.SelectedIndexChanged
        Dim p As PluginReference = TryCast(lstPlugins.SelectedItem, PluginReference)
        If p Is Nothing Then
            lblInfo.Text = ""
        Else
            lblInfo.Text = p.PluginName & " " & p.PluginVersion & vbCrLf & p.PluginDescription
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        For i As Integer = 0 To lstPlugins.Items.Count - 1
            DirectCast(lstPlugins.Items(i), PluginReference).IsDisabled = Not lstPlugins.GetItemChecked(i)
        Next
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
