' A dialog that loads a DialogOptions_Templates value into text boxes and check boxes, checks the
' name and category text as focus leaves each box, and copies the controls back into MyOptions
' only when OK is pressed. Assigning Options triggers RefreshDisplay, which raises Refreshing so
' the Owns handler leaves the loaded Locks and Hides values alone. Canceled starts True and only
' OK clears it, so the caller reads Canceled and then Options after the dialog closes. Outside
' tablet mode, the window state, location and size are kept in frmMain's WindowsConfig between
' uses.
Option Explicit On

Imports System.ComponentModel
Imports GCA5Engine

Public Class frmTemplateOptions
    Inherits System.Windows.Forms.Form

#Region " Variables "
    Private MyOptions As New DialogOptions_Templates
    ''' <summary>
    ''' Set only while RefreshDisplay writes the controls, so chkOwns_CheckedChanged can tell code
    ''' changes from user clicks.
    ''' </summary>
    Private Refreshing As Boolean = False
#End Region

#Region " Properties "
    ''' <summary>
    ''' Closing through Cancel or the window frame leaves this True.
    ''' </summary>
    Public Property Canceled As Boolean = True
    Public Property Options() As DialogOptions_Templates
        Get
            Return (MyOptions)
        End Get
        Set(ByVal value As DialogOptions_Templates)
            MyOptions = value
            ' If the assigned options have no CurrentCharacter, this closes the form.
            RefreshDisplay()
        End Set
    End Property

#End Region

#Region "Procedures"


    ''' <summary>
    ''' Called only from btnOK_Click; each flag is reset to False and then set True only when its
    ''' box is checked.
    ''' </summary>
    Private Sub SaveOptions()
        MyOptions.Name = txtName.Text
        MyOptions.Category = txtCategory.Text

        MyOptions.Owns = False
        MyOptions.Locks = False
        MyOptions.Hides = False
        If chkOwns.Checked Then
            MyOptions.Owns = True
        End If
        If chkLocks.Checked Then
            MyOptions.Locks = True
        End If
        If chkHides.Checked Then
            MyOptions.Hides = True
        End If
        MyOptions.IncludeBodyType = False
        MyOptions.IncludeHitTable = False
        If chkIncludeBody.Checked Then
            MyOptions.IncludeBodyType = True
        End If
        If chkIncludeHitTable.Checked Then
            MyOptions.IncludeHitTable = True
        End If
    End Sub

    Private Sub RefreshDisplay()
        ' The body and hit table labels below read from CurrentCharacter, so without one the
        ' dialog closes instead of showing.
        If MyOptions.CurrentCharacter Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        ' Setting chkOwns.Checked raises CheckedChanged; without this guard, loading Owns=True
        ' with Locks=False would check Locks and Hides as soon as chkOwns turned on.
        Refreshing = True
        txtName.Text = MyOptions.Name
        txtCategory.Text = MyOptions.Category

        chkOwns.Checked = False
        chkLocks.Checked = False
        chkHides.Checked = False
        If MyOptions.Owns Then
            chkOwns.Checked = True
        End If
        If MyOptions.Locks Then
            chkLocks.Checked = True
        End If
        If MyOptions.Hides Then
            chkHides.Checked = True
        End If

        chkIncludeBody.Checked = False
        chkIncludeHitTable.Checked = False
        If MyOptions.IncludeBodyType Then
            chkIncludeBody.Checked = True
        End If
        If MyOptions.IncludeHitTable Then
            chkIncludeHitTable.Checked = True
        End If

        bblBody.Text = "Current: [b]" & MyOptions.CurrentCharacter.DefaultBodyType & "[/b]"
        bblHitTable.Text = "Current: [b]" & MyOptions.CurrentCharacter.DefaultHitTable.Name & "[/b]"

        Refreshing = False
    End Sub

    ''' <summary>
    ''' Runs three checks in order (forbidden characters, then parentheses, then braces) and stops
    ''' at the first failure, which marks the box yellow and disables OK. Each message text is also
    ''' its key, so a passing check clears that same message from Errors. OK is enabled again only
    ''' by SetErrorsSize once no errors remain.
    ''' </summary>
    Private Function ValidName(ByVal sender As TextBox, Optional ByVal NameSnippet As String = "name") As Boolean
        Dim InvalidCharErr As String = "Do not include any of these characters in your " & NameSnippet & ": < > [ ] """
        Dim MismatchParens As String = "You have a mismatched number of parentheses in your " & NameSnippet
        Dim MismatchBraces As String = "You have a mismatched number of braces in your " & NameSnippet

        Dim ThisCntrl As Control = sender
        Dim tempName As String = sender.Text.ToLower
        If tempName.Contains("<") OrElse _
           tempName.Contains(">") OrElse _
           tempName.Contains("[") OrElse _
           tempName.Contains("]") OrElse _
           tempName.Contains("""") _
        Then
            Errors.AddError(InvalidCharErr, ThisCntrl)
            ThisCntrl.BackColor = Color.Yellow
            btnOK.Enabled = False
            Return False
        Else
            Errors.ClearError(InvalidCharErr)
        End If
        ' Only the totals are compared, not whether each opener comes before its closer.
        If Not InCount(tempName, "(") = InCount(tempName, ")") Then
            Errors.AddError(MismatchParens, ThisCntrl)
            ThisCntrl.BackColor = Color.Yellow
            btnOK.Enabled = False
            Return False
        Else
            Errors.ClearError(MismatchParens)
        End If
        If Not InCount(tempName, "{") = InCount(tempName, "}") Then
            Errors.AddError(MismatchBraces, ThisCntrl)
            ThisCntrl.BackColor = Color.Yellow
            btnOK.Enabled = False
            Return False
        Else
            Errors.ClearError(MismatchBraces)
        End If

        Return True
    End Function

    ''' <summary>
    ''' The colon is checked first; if it is absent, the text still goes through ValidName with
    ''' "category name" in its messages.
    ''' </summary>
    Private Function ValidCategory(ByVal sender As TextBox) As Boolean
        Dim InvalidCatColon As String = "Do not include a : in your category name."
        Dim ThisCntrl As Control = sender
        Dim tempName As String = sender.Text.ToLower
        If tempName.Contains(":") Then
            Errors.AddError(InvalidCatColon, ThisCntrl)
            ThisCntrl.BackColor = Color.Yellow
            btnOK.Enabled = False
            Return False
        Else
            Errors.ClearError(InvalidCatColon)
        End If
        Return ValidName(sender, "category name")
    End Function

    ''' <summary>
    ''' Locks and Hides are only available while Owns is checked: checking Owns enables and checks
    ''' both, and unchecking disables and clears both.
    ''' </summary>
    Private Sub FixCheckboxesToMatchAvailability()
        If chkOwns.Checked Then
            chkHides.Enabled = True
            chkLocks.Enabled = True
            chkHides.Checked = True
            chkLocks.Checked = True
        Else
            chkHides.Enabled = False
            chkLocks.Enabled = False
            chkHides.Checked = False
            chkLocks.Checked = False
        End If
    End Sub
#End Region

#Region " Event Handlers "
    Private Sub frmTemplateOptions_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' In tablet mode Load copies frmMain's bounds, so nothing is saved, and the remembered
        ' layout stays as it was.
        If My.Forms.frmMain.DisplayConfig.InTabletMode Then Exit Sub

        My.Forms.frmMain.WindowsConfig.SaveAsTemplateState = Me.WindowState
        ' Location and size are stored only in the Normal state, so maximized or minimized bounds
        ' never replace the remembered ones.
        If Me.WindowState = FormWindowState.Normal Then
            My.Forms.frmMain.WindowsConfig.SaveAsTemplateLocation = Me.Location
            My.Forms.frmMain.WindowsConfig.SaveAsTemplateSize = Me.Size
        End If
    End Sub

    Private Sub frmTemplateOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If My.Forms.frmMain.DisplayConfig.InTabletMode Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = My.Forms.frmMain.Location
            Me.Size = My.Forms.frmMain.Size
        Else
            ' A zero width or height means no size has been saved yet, so the designer's location
            ' and size are kept.
            If My.Forms.frmMain.WindowsConfig.SaveAsTemplateSize.Width > 0 AndAlso My.Forms.frmMain.WindowsConfig.SaveAsTemplateSize.Height > 0 Then
                Me.Location = My.Forms.frmMain.WindowsConfig.SaveAsTemplateLocation
                Me.Size = My.Forms.frmMain.WindowsConfig.SaveAsTemplateSize
            End If
            Me.WindowState = My.Forms.frmMain.WindowsConfig.SaveAsTemplateState
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Options are copied before Canceled is cleared and the form closes, so the caller sees
        ' the new values.
        SaveOptions()
        Canceled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub chkOwns_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOwns.CheckedChanged
        If Refreshing Then Exit Sub
        FixCheckboxesToMatchAvailability()
    End Sub

    ''' <summary>
    ''' In WinForms, Leave fires before Validated, so LeaveTextBox clears the color first and a
    ''' failed check can then set yellow again.
    ''' </summary>
    Private Sub txtName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Validated
        ValidName(txtName)
    End Sub

    Private Sub txtCategory_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCategory.Validated
        ValidCategory(txtCategory)
    End Sub

    Private Sub LeaveTextBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Leave, txtCategory.Leave
        ' The call is late-bound; assigning Nothing gives Color.Empty, so the box returns to its
        ' default background.
        sender.backcolor = Nothing
    End Sub

    Private Sub Errors_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Errors.VisibleChanged
        SetErrorsSize()
    End Sub

    ''' <summary>
    ''' Runs only when Errors changes visibility; with no errors left, it hides the panel and
    ''' re-enables OK.
    ''' </summary>
    Private Sub SetErrorsSize()
        If Errors.ErrorsCount > 0 Then
            pnlErrors.Visible = True
            pnlErrors.SendToBack()
        Else
            pnlErrors.Visible = False
            btnOK.Enabled = True
        End If
    End Sub

#End Region
End Class
