''' <summary>
''' A message dialog with a caption, a text body, an optional Cancel button and an optional
''' confirmation checkbox that must be ticked before OK is enabled. The caller sets the properties,
''' shows the form, and reads Canceled after it closes. Canceled starts True, so closing the form
''' any way other than OK reports a cancel.
''' </summary>
Public Class frmMessage

    Private pConfirmOK As Boolean = False
    Private pShowCancel As Boolean = False
    Private pCaption As String = ""
    Private pMessage As String = ""

    Public Property Canceled As Boolean = True

    Public Property Caption() As String
        Get
            Return pCaption
        End Get
        Set(ByVal value As String)
            ' A caption longer than 400 characters is cut to its first 400, and the label shows
            ' the stored, possibly shortened value.
            If Len(value) > 400 Then
                value = value.Substring(0, 400)
            End If
            pCaption = value
            lblCaption.Text = pCaption
        End Set
    End Property

    Public Property Message() As String
        Get
            Return pMessage
        End Get
        Set(ByVal value As String)
            ' The message text is capped the same way, at 30000 characters.
            If Len(value) > 30000 Then
                value = value.Substring(0, 30000)
            End If
            pMessage = value
            txtText.Text = pMessage
        End Set
    End Property

    Public Property ShowCancel() As Boolean
        Get
            Return pShowCancel
        End Get
        Set(ByVal value As Boolean)
            pShowCancel = value
            If pShowCancel Then
                btnCancel.Enabled = True
                btnCancel.Visible = True
            Else
                btnCancel.Enabled = False
                btnCancel.Visible = False
            End If
        End Set
    End Property


    Public Property ConfirmOK() As Boolean
        Get
            Return pConfirmOK
        End Get
        Set(ByVal value As Boolean)
            pConfirmOK = value
            ' Turning confirmation on disables OK. The checkbox handler then enables OK only while
            ' the box is checked.
            If pConfirmOK Then
                chkConfirmOK.Enabled = True
                chkConfirmOK.Visible = True
                btnOK.Enabled = False
            Else
                chkConfirmOK.Enabled = False
                chkConfirmOK.Visible = False
                btnOK.Enabled = True
            End If
        End Set
    End Property

    Private Sub chkConfirmOK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConfirmOK.CheckedChanged
        If chkConfirmOK.Checked Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Canceled = False
        ' Closing a form shown with ShowDialog leaves it alive, so the caller reads Canceled
        ' afterwards. (Hide would end the dialog too, but Mono then leaves the owner disabled.)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Close()
    End Sub

    Private Sub frmMessage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    Private Sub frmMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This check runs at load, so ShowCancel must be set before the form is shown. When Cancel
        ' is hidden, OK moves into Cancel's position.
        If ShowCancel = False Then
            btnOK.Left = btnCancel.Left
        End If
    End Sub

End Class
