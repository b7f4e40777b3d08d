''' <summary>
''' Shows a message held as RTF (Message) under a plain caption, with OK. ConfirmOK asks the user
''' to tick a check box before OK is enabled.
''' </summary>
Public Class frmMessageRTF
    Inherits Form

    Friend WithEvents lblCaption As New Label With {.Dock = DockStyle.Top, .AutoSize = False, .Height = 44, .Padding = New Padding(6)}
    Friend WithEvents rtfText As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .BackColor = SystemColors.Window}
    Friend WithEvents pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    Friend WithEvents btnOK As New Button With {.Text = "&OK", .DialogResult = DialogResult.OK}
    Friend WithEvents chkConfirmOK As New CheckBox With {.Text = "I have read this message.", .AutoSize = True, .Visible = False}

    Public Property Canceled As Boolean = True

    Public Sub New()
        Me.Text = "Message"
        Me.ClientSize = New Size(480, 360)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        pnlButtons.Controls.AddRange(New Control() {btnOK, chkConfirmOK})
        Me.Controls.Add(rtfText)
        Me.Controls.Add(lblCaption)
        Me.Controls.Add(pnlButtons)
        Me.AcceptButton = btnOK
    End Sub

    Public Property Caption() As String
        Get
            Return lblCaption.Text
        End Get
        Set(ByVal value As String)
            lblCaption.Text = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return rtfText.Rtf
        End Get
        Set(ByVal value As String)
            If value.TrimStart.StartsWith("{\rtf") Then
                rtfText.Rtf = value
            Else
                rtfText.Rtf = "{\rtf1\ansi{\fonttbl{\f0 " & Me.Font.Name & ";}{\f1 " & Me.Font.Name & ";}}{\colortbl;\red192\green0\blue0;\red0\green0\blue160;}\f0 " & value & "}"
            End If
        End Set
    End Property

    Public Property ConfirmOK() As Boolean
        Get
            Return chkConfirmOK.Visible
        End Get
        Set(ByVal value As Boolean)
            chkConfirmOK.Visible = value
            btnOK.Enabled = Not value
        End Set
    End Property

    Private Sub chkConfirmOK_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkConfirmOK.CheckedChanged
        btnOK.Enabled = chkConfirmOK.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Hide()
    End Sub
End Class
