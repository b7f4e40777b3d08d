' Wraps this form's labels, rich-text box and check box in string and Boolean properties, so a
' caller can fill the title, explanation, question and update notes before showing the form and
' read the check box state afterwards.
Imports GCA5Engine

Public Class frmUpdateAvailable
    Public Property TitleText() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property
    Public Property ExplainerText() As String
        Get
            Return lblExplainer.Text
        End Get
        Set(ByVal value As String)
            lblExplainer.Text = value
        End Set
    End Property
    Public Property QuestionText() As String
        Get
            Return lblQuestion.Text
        End Get
        Set(ByVal value As String)
            lblQuestion.Text = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the box's plain text, so any RTF formatting set here is not returned on
    ''' read.
    ''' </summary>
    Public Property UpdateDescription() As String
        Get
            Return rtfText.Text
        End Get
        Set(ByVal value As String)
            Try
                rtfText.Rtf = value
            Catch ex As ArgumentException
                rtfText.Text = value
            Catch ex As Exception
                MsgBox("frmUpdateAvailable: " & Err.Number & ": " & ex.Message & ControlChars.NewLine & "Stack Trace: " & ControlChars.NewLine & ex.StackTrace)
                Notify("frmUpdateAvailable: " & Err.Number & ": " & ex.Message & ControlChars.NewLine & "Stack Trace: " & ControlChars.NewLine & ex.StackTrace, Priority.Normal)
            End Try
        End Set
    End Property

    Public Property NoRestartAfter() As Boolean
        Get
            Return chkNoRestart.Checked
        End Get
        Set(ByVal value As Boolean)
            chkNoRestart.Checked = value
        End Set
    End Property
End Class
