Imports GCA5Engine
''' <summary>
''' Builds a combination (a sequence of attacks) for the combo trait ComboOwner in a usrEditCombo.
''' OK keeps it; Cancel (or an illegal combination left in place) reports Canceled, and the caller
''' then drops the combo.
''' </summary>
Public Class frmCombos

    Private MyOwner As GCATrait
    Private IsIllegal As Boolean = False
    Public Property Canceled As Boolean = True

    Public Property ComboOwner() As GCATrait
        Get
            Return MyOwner
        End Get
        Set(ByVal value As GCATrait)
            MyOwner = value
            usrCombo.EditItem = MyOwner
        End Set
    End Property

    Private Sub usrCombo_IllegalCombination(ByVal sender As Control, ByVal e As EventArgs) Handles usrCombo.IllegalCombination
        IsIllegal = True
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If IsIllegal Then
            IsIllegal = False
            MsgBox("This combination isn't allowed. Change it, or cancel.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Canceled = False
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Hide()
    End Sub
End Class
