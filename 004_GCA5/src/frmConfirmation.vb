Imports GCA5Engine
''' <summary>
''' Asks the user to confirm something the engine is about to do: the message, an optional check
''' box (such as "don't ask again") and Yes/No. The answers are written back to the options.
''' </summary>
Public Class frmConfirmation
    Inherits Form

    Private MyOptions As DialogOptions_Confirm

    Friend WithEvents lblMessage As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(10)}
    Friend WithEvents chkOption As New CheckBox With {.Dock = DockStyle.Bottom, .Padding = New Padding(10, 0, 0, 0), .Height = 26}
    Friend WithEvents pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    Friend WithEvents btnNo As New Button With {.Text = "&No", .DialogResult = DialogResult.Cancel}
    Friend WithEvents btnYes As New Button With {.Text = "&Yes"}

    Public Sub New()
        Me.Text = "Confirm"
        Me.ClientSize = New Size(400, 200)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        pnlButtons.Controls.AddRange(New Control() {btnNo, btnYes})
        Me.Controls.Add(lblMessage)
        Me.Controls.Add(chkOption)
        Me.Controls.Add(pnlButtons)
        Me.AcceptButton = btnYes
        Me.CancelButton = btnNo
    End Sub

    Public Property Options() As DialogOptions_Confirm
        Get
            Return MyOptions
        End Get
        Set(ByVal value As DialogOptions_Confirm)
            MyOptions = value
            Me.Text = MyOptions.Caption
            lblMessage.Text = MyOptions.MessageText
            chkOption.Text = MyOptions.CheckBoxText
            chkOption.Visible = MyOptions.CheckBoxText <> ""
            chkOption.Checked = MyOptions.CheckBoxChecked
            MyOptions.Canceled = True
        End Set
    End Property

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
        MyOptions.Canceled = False
        MyOptions.CheckBoxChecked = chkOption.Checked
        Me.Hide()
    End Sub

    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNo.Click
        MyOptions.Canceled = True
        MyOptions.CheckBoxChecked = chkOption.Checked
        Me.Hide()
    End Sub
End Class
