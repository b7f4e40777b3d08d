' A sheet option editor for a true/false value: Yes/No radio buttons (AsYesNo) or a single check box.
Public Class usrSheetOptionTrueFalse
    Implements Interfaces.ISheetOptionControl

    Public Event ValueChanged(ByVal sender As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    Private MyOption As New GCA5Engine.SheetOption
    ''' <summary>
    ''' False is the default, so the control starts in check box mode.
    ''' </summary>
    Private pAsYesNo As Boolean = False
    ''' <summary>
    ''' Loading is True while RefreshDisplay pushes the stored value into the controls. SetValue
    ''' ignores the CheckedChanged events this raises, so refreshing neither writes the value back
    ''' nor raises ValueChanged.
    ''' </summary>
    Private Loading As Boolean = False

    ''' <summary>
    ''' ArrangeControls runs once here, so the default check box layout is in place before any
    ''' option is assigned.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ArrangeControls()
    End Sub

    Public Property SheetOption() As GCA5Engine.SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As GCA5Engine.SheetOption)
            MyOption = value
            Me.ForeColor = MyOption.DisplayFormat.ForeColor
            Me.BackColor = MyOption.DisplayFormat.BackColor
            Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
            RefreshDisplay()
        End Set
    End Property

    ''' <summary>True shows Yes/No radio buttons beside the prompt; False shows the prompt as a check box.</summary>
    Public Property AsYesNo() As Boolean
        Get
            Return pAsYesNo
        End Get
        Set(ByVal value As Boolean)
            pAsYesNo = value
            RefreshDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Nothing gives False, and a Boolean is used as is. Any other value is trimmed, lowercased and
    ''' matched against true, yes, 1, -1 and on, so "No" or "2" give False.
    ''' </summary>
    Private Function CurrentValue() As Boolean
        Dim v As Object = MyOption.Value
        If v Is Nothing Then Return False
        If TypeOf v Is Boolean Then Return CBool(v)
        Select Case v.ToString.Trim.ToLower
            Case "true", "yes", "1", "-1", "on"
                Return True
        End Select
        Return False
    End Function

    Private Sub RefreshDisplay()
        Loading = True
        lblPrompt.Text = MyOption.UserPrompt
        chkValue.Text = MyOption.UserPrompt
        chkValue.Checked = CurrentValue()
        radYes.Checked = CurrentValue()
        radNo.Checked = Not CurrentValue()
        Loading = False
        ' Layout runs after Loading is cleared, because the visible controls depend on pAsYesNo.
        ArrangeControls()
    End Sub

    Private Sub ArrangeControls()
        lblPrompt.Visible = pAsYesNo
        radYes.Visible = pAsYesNo
        radNo.Visible = pAsYesNo
        chkValue.Visible = Not pAsYesNo
        chkValue.Location = New Point(3, 5)
        ' radNo is right-aligned 6 pixels from the edge, radYes sits 6 pixels to its left, and the
        ' prompt fills the space up to 4 pixels before radYes. For example, with width 300, radNo
        ' 40 wide and radYes 45 wide, radNo's left is 254 and radYes's left is 203.
        radNo.Location = New Point(Math.Max(0, ClientSize.Width - radNo.Width - 6), 4)
        radYes.Location = New Point(Math.Max(0, radNo.Left - radYes.Width - 6), 4)
        lblPrompt.Width = Math.Max(10, radYes.Left - lblPrompt.Left - 4)
        Dim h As Integer
        If pAsYesNo Then
            h = lblPrompt.GetPreferredSize(New Size(lblPrompt.Width, 0)).Height
            lblPrompt.Height = h
            ' The height is the wrapped prompt height plus 6, or the radio bottom plus 4,
            ' whichever is larger.
            h = Math.Max(h + 6, radYes.Bottom + 4)
        Else
            h = chkValue.Bottom + 5
        End If
        ' Changing ClientSize raises Resize and reruns this method; the rerun finds the height
        ' equal and stops.
        If Me.ClientSize.Height <> h Then Me.ClientSize = New Size(Me.ClientSize.Width, h)
    End Sub

    Private Sub usrSheetOptionTrueFalse_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ArrangeControls()
    End Sub

    Private Sub usrSheetOptionTrueFalse_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        ArrangeControls()
    End Sub

    Private Sub SetValue(ByVal NewValue As Boolean)
        If Loading Then Exit Sub
        MyOption.Value = NewValue
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub chkValue_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkValue.CheckedChanged
        SetValue(chkValue.Checked)
    End Sub

    Private Sub radYes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radYes.CheckedChanged
        ' Only the button that becomes checked calls SetValue. The partner being unchecked also
        ' raises CheckedChanged, so without this test one click would store both values.
        If radYes.Checked Then SetValue(True)
    End Sub

    Private Sub radNo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNo.CheckedChanged
        If radNo.Checked Then SetValue(False)
    End Sub
End Class
