''' <summary>
''' A user control that wraps lblLabel and keeps its own height fitted to the label's wrapped text.
''' Changes to text, font, padding or size all go through ResizeText, which fixes the label's width
''' and then sets the control's client height from the label's height.
''' </summary>
Public Class MiserAutoHeightLabel


    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Description("The text associated with the control."), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
    System.ComponentModel.Bindable(True), System.ComponentModel.Browsable(True), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), _
    System.ComponentModel.SettingsBindable(True)> _
    Public Overrides Property Text() As String
        Get
            Return Me.lblLabel.Text
        End Get
        Set(ByVal value As String)
            Me.lblLabel.Text = value
            Me.ResizeText()
        End Set
    End Property


    Private Sub usrAutoHeightLabel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Me.ResizeText()
    End Sub

    Private Sub usrAutoHeightLabel_PaddingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PaddingChanged
        Me.ResizeText()
    End Sub

    Private Sub usrAutoHeightLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.ResizeText()
    End Sub

    Private Sub MiserAutoHeightLabel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Me.ResizeText()
    End Sub

    Private Sub ResizeText()
        Dim w As Integer = 0
        Dim h As Integer = 0
        w = Me.ClientSize.Width - Me.lblLabel.Left - Me.Padding.Right
        ' Setting both the minimum and the maximum width to w, with 0 height meaning no height
        ' limit, makes the label wrap at w. For example, width 200, label left 5 and right padding
        ' 5 give w 190.
        lblLabel.MaximumSize = New Size(w, 0)
        lblLabel.MinimumSize = New Size(w, 0)
        h = Me.lblLabel.Size.Height
        ' A label height of 8 becomes 10, and with top and bottom padding of 3 the client height
        ' is 16.
        If h < 10 Then
            h = 10
        End If
        ' Setting ClientSize re-enters this method through the Resize and SizeChanged handlers.
        ' The width is unchanged, so the label wraps the same way.
        Me.ClientSize = New Size(Me.ClientSize.Width, h + Me.Padding.Bottom + Me.Padding.Top)
    End Sub

End Class
