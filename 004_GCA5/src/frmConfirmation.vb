Imports GCA5Engine
''' <summary>
''' Asks the user to confirm something the engine is about to do: the message, an optional check
''' box (such as "don't ask again") and Yes/No. The answers are written back to the options.
''' </summary>
Public Class frmConfirmation

    Private MyOptions As DialogOptions_Confirm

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
