''' <summary>
''' Tells the user that the library a character was saved with can't be used, and asks what to do.
''' OptionFlags says which answers are offered (bit values: 1 load with the current library, 2 choose
''' another library, 4 don't load the character; 0 offers all); SelectedOption returns the bit chosen.
''' </summary>
Public Class frmCharLibNotFound

    Private Shared ReadOnly Answers As String() = {"Load the character with the current library.", "Choose another library for the character.", "Don't load the character."}

    Public Property Canceled As Boolean = True
    Public Property SelectedOption As Integer = 0

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' One radio button per answer offered.
        OptionFlags = 0
    End Sub

    Public Property Message() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal value As String)
            lblMessage.Text = value
        End Set
    End Property

    Public Property OptionFlags() As Integer
        Get
            Return MyFlags
        End Get
        Set(ByVal value As Integer)
            MyFlags = value
            pnlOptions.Controls.Clear()
            For i As Integer = 0 To Answers.Length - 1
                Dim bit As Integer = 1 << i
                If value = 0 OrElse (value And bit) <> 0 Then
                    pnlOptions.Controls.Add(New RadioButton With {.Text = Answers(i), .Tag = bit, .AutoSize = True, .Checked = pnlOptions.Controls.Count = 0})
                End If
            Next
        End Set
    End Property
    Private MyFlags As Integer = 0

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        For Each rb As RadioButton In pnlOptions.Controls
            If rb.Checked Then SelectedOption = CInt(rb.Tag)
        Next
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
