''' <summary>
''' Asks for the user name and password of one update site. Canceled stays True unless OK is
''' clicked, so closing from the title bar also counts as canceled.
''' </summary>
Public Class frmLogin

    ''' <summary>
    ''' Kept apart from lblSite, so that SiteName returns the bare name and not the prompt sentence
    ''' built from it.
    ''' </summary>
    Private pSiteName As String = ""

    Public Property Canceled As Boolean = True

    Public Property SiteName() As String
        Get
            Return pSiteName
        End Get
        Set(ByVal value As String)
            pSiteName = value
            ' Rebuilt on each set. For example, "Main" gives "Please log in to 'Main' to download
            ' this package.", and an empty name leaves the quotes empty.
            lblSite.Text = "Please log in to '" & value & "' to download this package."
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes txtLogin directly, and Password does the same with txtPassword, so no
    ''' separate copy of what the user typed is kept.
    ''' </summary>
    Public Property Login() As String
        Get
            Return txtLogin.Text
        End Get
        Set(ByVal value As String)
            txtLogin.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property

    Public Property DoNotSaveLogin() As Boolean
        Get
            Return chkDoNotSaveLogin.Checked
        End Get
        Set(ByVal value As Boolean)
            chkDoNotSaveLogin.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this raises CheckedChanged when the value changes, and that handler updates the
    ''' password masking.
    ''' </summary>
    Public Property ShowPassword() As Boolean
        Get
            Return chkShowPassword.Checked
        End Get
        Set(ByVal value As Boolean)
            chkShowPassword.Checked = value
        End Set
    End Property

    Private Sub chkShowPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowPassword.CheckedChanged
        ' Masking is the opposite of the box, so a checked box shows the password as plain text.
        txtPassword.UseSystemPasswordChar = Not chkShowPassword.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Set again even though it starts True, so that the form still reports a cancel if it is
        ' reused after an earlier OK.
        Canceled = True
        Me.Close()
    End Sub

End Class
