''' <summary>
''' Asks the user for one line of text: the caller sets Title, Prompt and Value, shows the form,
''' then reads Value and Canceled after it closes. Canceled starts True and only the OK button sets
''' it False, so closing the window any other way counts as a cancel. Value follows every edit
''' through TextChanged.
''' </summary>
Public Class frmInputBox

    Public Property Canceled As Boolean = True
    Public Property Title As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property
    Private pText As String = ""
    Public Property Value() As String
        Get
            Return pText
        End Get
        Set(ByVal value As String)
            pText = value
            txtEntry.Text = pText
        End Set
    End Property
    Public Property Prompt() As String
        Get
            Return lblPrompt.Text
        End Get
        Set(ByVal value As String)
            lblPrompt.Text = value
        End Set
    End Property

    Private Sub txtEntry_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEntry.TextChanged
        pText = txtEntry.Text
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Close()

    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Close()

    End Sub

End Class
