' A sheet option header: the prompt shown in bold as a section title over the options that follow. It holds no value.
Public Class usrSheetOptionHeader
    Implements Interfaces.ISheetOptionControl

    Public Event ValueChanged(ByVal sender As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    ''' <summary>
    ''' MyOption starts as a new SheetOption, so the getter returns an object even before any option
    ''' is assigned.
    ''' </summary>
    Private MyOption As New GCA5Engine.SheetOption

    Public Property SheetOption() As GCA5Engine.SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(ByVal value As GCA5Engine.SheetOption)
            MyOption = value
            Me.ForeColor = MyOption.DisplayFormat.ForeColor
            Me.BackColor = MyOption.DisplayFormat.BackColor
            Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
            lblHeader.Text = MyOption.UserPrompt
            SetHeight()
        End Set
    End Property

    ''' <summary>
    ''' The label takes the client width less 6, but never under 10, and its height is its preferred
    ''' height when wrapped to that width. The control height is the label bottom plus 4. Setting
    ''' ClientSize raises Resize, which runs this again; that second pass finds the height already
    ''' matches and stops.
    ''' </summary>
    Private Sub SetHeight()
        lblHeader.Font = New Font(Me.Font, FontStyle.Bold)
        lblHeader.Width = Math.Max(10, ClientSize.Width - 6)
        lblHeader.Height = lblHeader.GetPreferredSize(New Size(lblHeader.Width, 0)).Height
        Dim h As Integer = lblHeader.Bottom + 4
        If ClientSize.Height <> h Then ClientSize = New Size(ClientSize.Width, h)
    End Sub

    ''' <summary>
    ''' This handles FontChanged as well as Resize, so the bold label font is rebuilt from the
    ''' control's new font.
    ''' </summary>
    Private Sub usrSheetOptionHeader_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.FontChanged
        SetHeight()
    End Sub
End Class
