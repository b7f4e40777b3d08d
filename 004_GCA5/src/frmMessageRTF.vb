''' <summary>
''' Shows a message held as RTF (Message) under a plain caption, with OK. ConfirmOK asks the user
''' to tick a check box before OK is enabled.
''' </summary>
Public Class frmMessageRTF

    Public Property Canceled As Boolean = True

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
