Imports GCA5Engine
''' <summary>
''' Shows a plugin's options (a SheetOptionsManager) in a usrSheetOptionsPanel, with OK, Cancel and
''' Defaults. Values are edited in place; Cancel puts back the values the dialog started with.
''' </summary>
Public Class frmSimpleSheetOptions

    Private MyOptions As SheetOptionsManager
    ''' <summary>
    ''' StartValues(i - 1) holds the value of option i, since the options are numbered from 1.
    ''' </summary>
    Private StartValues As New List(Of Object)

    Public Property Canceled As Boolean = True
    Public Property Plugin As Object
    Public Property AlwaysStartWithDefaultSettings As Boolean = False

    Public Property Title() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return lblCaption.Text
        End Get
        Set(ByVal value As String)
            lblCaption.Text = value
        End Set
    End Property

    Public Property SheetOptions() As SheetOptionsManager
        Get
            Return MyOptions
        End Get
        Set(ByVal value As SheetOptionsManager)
            MyOptions = value
            ' The snapshot is rebuilt for each manager assigned, so Cancel restores only the
            ' values of the current one.
            StartValues.Clear()
            If MyOptions IsNot Nothing Then
                ' The values are copied before any defaults are applied, so Cancel brings back the
                ' values from before the dialog opened even when AlwaysStartWithDefaultSettings is
                ' on. That flag takes effect only if it is set before SheetOptions.
                For i As Integer = 1 To MyOptions.OptionsCount
                    StartValues.Add(MyOptions.SheetOption(i).Value)
                Next
                If AlwaysStartWithDefaultSettings Then SetDefaults()
            End If
            pnlOptions.SheetOptions = MyOptions
        End Set
    End Property

    Private Sub SetDefaults()
        For i As Integer = 1 To MyOptions.OptionsCount
            ' Only the option values change here; the panel has to be given the manager again to
            ' show them.
            MyOptions.SheetOption(i).Value = MyOptions.SheetOption(i).DefaultValue
        Next
    End Sub

    Private Sub btnDefaults_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDefaults.Click
        If MyOptions Is Nothing Then Exit Sub
        SetDefaults()
        ' Reassigning the same manager makes the panel show the default values just written.
        pnlOptions.SheetOptions = MyOptions
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Canceled = False
        ' The edits were already made in place, so OK only has to report that the dialog was not
        ' canceled.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If MyOptions IsNot Nothing Then
            ' Math.Min keeps the loop within both the snapshot and the current option count.
            For i As Integer = 1 To Math.Min(MyOptions.OptionsCount, StartValues.Count)
                MyOptions.SheetOption(i).Value = StartValues(i - 1)
            Next
        End If
        Canceled = True
        Me.Hide()
    End Sub
End Class
