' Shows a pick list of ChooseListItem entries taken from a DialogOptions_Choose and writes the
' user's choice back onto those items and the options object. Setting Options swaps in the list
' and applies the title and explainer text. Load restores the saved window geometry and fills the
' list box. OK and Cancel record the outcome and hide the form instead of closing it, so the
' caller reads Canceled, the options' WasCanceled and each item's Selected flag afterwards.
Imports GCA5Engine

Public Class frmChoose

    Private pChoiceNum As Integer = 0
    Private pChoiceText As String = ""
    Private pFormCaption As String = "Choose an item"
    Private pFormText As String = "Please select one of the above choices for use in your newly added item."
    Private MyListItems As Collection
    Private MyOptions As DialogOptions_Choose

    ''' <summary>
    ''' Items must be assigned before the form first loads, because the list box is filled only in
    ''' the Load handler; the text labels are updated at once.
    ''' </summary>
    Property Options() As DialogOptions_Choose
        Set(ByVal value As DialogOptions_Choose)
            MyOptions = value
            MyListItems = MyOptions.ListItems
            UpdateForm()
        End Set
        Get
            Return MyOptions
        End Get
    End Property

    ''' <summary>
    ''' Starts as True, so a window closed without pressing OK reads as canceled.
    ''' </summary>
    Property Canceled() As Boolean = True

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        MyOptions = New DialogOptions_Choose()
        MyListItems = New Collection()
    End Sub

    Private Sub frmChoose_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Save window size
        frmMain.WindowsConfig.ChooseLocation = Me.Location
        frmMain.WindowsConfig.ChooseSize = Me.Size
    End Sub

    Private Sub frmChoose_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'load size
        If frmMain.WindowsConfig.ChooseSize.Width > 0 Then
            If frmMain.WindowsConfig.ChooseSize.Height > 0 Then
                Me.Location = frmMain.WindowsConfig.ChooseLocation
                Me.Size = frmMain.WindowsConfig.ChooseSize
            End If
        End If
        UpdateList()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim LI As ChooseListItem
        ' Every flag is cleared first, so items the user deselected do not keep Selected from the
        ' previous state.
        For Each LI In MyListItems
            LI.Selected = False
        Next
        For Each LI In lstChoices.SelectedItems
            LI.Selected = True
        Next
        Canceled = False
        MyOptions.WasCanceled = False
        ' Hiding keeps the form and its results alive for the caller.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Canceled = True
        MyOptions.WasCanceled = True
        Me.Hide()
    End Sub

    Private Sub lstChoices_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstChoices.DoubleClick
        btnOK.PerformClick()
    End Sub

    Private Sub lstChoices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstChoices.SelectedIndexChanged
        Dim col As New Collection
        Dim flag As Boolean = False
        Dim LI As ChooseListItem
        For Each LI In lstChoices.SelectedItems
            ' Only traits are sent to the info pane; a selection with no traits leaves it
            ' unchanged.
            If TypeOf LI.SourceObject Is GCATrait OrElse TypeOf LI.SourceObject Is SystemTrait Then
                col.Add(LI.SourceObject)
                flag = True
            End If
        Next
        If flag Then
            frmMain.InfoPrint(col)
        End If
    End Sub

    Private Sub UpdateForm()
        If Not String.IsNullOrWhiteSpace(MyOptions.FormExplainer) Then
            lblText.Text = MyOptions.FormExplainer
        End If
        If Not String.IsNullOrWhiteSpace(MyOptions.FormTitle) Then
            Me.Text = MyOptions.FormTitle
        End If
    End Sub

    Private Sub UpdateList()
        lstChoices.BeginUpdate()
        lstChoices.Items.Clear()
        ' Each entry shows its displayname property instead of the object's ToString text.
        lstChoices.DisplayMember = "displayname"
        For Each LI As GCA5Engine.ChooseListItem In MyListItems
            lstChoices.Items.Add(LI)
            ' Items already flagged Selected are pre-selected, so reopening the dialog shows the
            ' earlier choice.
            If LI.Selected Then
                lstChoices.SelectedItem = LI
            End If
        Next
        lstChoices.EndUpdate()
    End Sub
End Class
