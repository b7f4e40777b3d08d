''' <summary>
''' Lists the plugins (enabled and disabled) with a check box each: checked means enabled. On OK
''' each plugin's IsDisabled follows its box and Plugins hands the list back; Canceled otherwise.
''' </summary>
Public Class frmPlugins
    Inherits Form

    Private MyPlugins As Collection
    Public Property Canceled As Boolean = True

    Friend WithEvents lstPlugins As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .IntegralHeight = False, .DisplayMember = "PluginName"}
    Friend WithEvents lblInfo As New Label With {.Dock = DockStyle.Bottom, .Height = 60, .Padding = New Padding(4)}
    Friend WithEvents pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    Friend WithEvents btnCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel}
    Friend WithEvents btnOK As New Button With {.Text = "&OK"}

    Public Sub New()
        Me.Text = "Plugins"
        Me.ClientSize = New Size(460, 400)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        Me.Controls.Add(lstPlugins)
        Me.Controls.Add(lblInfo)
        Me.Controls.Add(pnlButtons)
        Me.CancelButton = btnCancel
    End Sub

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
