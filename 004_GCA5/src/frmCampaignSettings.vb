Imports GCA5Engine
''' <summary>
''' Edits the character's campaign settings: campaign name, base points, disadvantage and quirk
''' limits, other points and money, and the tech level. Items holds the character's Tech Level trait
''' (or a stand-in built from BaseTL) and its Money trait; a changed TL is set on the Tech Level trait.
''' </summary>
Public Class frmCampaignSettings

    Private MyCampaign As CampaignInfo
    Private MyItems As Collection
    Public Property Canceled As Boolean = True

    Public Property CampaignInfo() As CampaignInfo
        Get
            Return MyCampaign
        End Get
        Set(ByVal value As CampaignInfo)
            MyCampaign = value
            If MyCampaign Is Nothing Then Exit Property
            txtName.Text = MyCampaign.Name
            txtBasePoints.Text = MyCampaign.BasePoints.ToString
            chkDisadLimit.Checked = MyCampaign.HasDisadLimit
            txtDisadLimit.Text = MyCampaign.DisadLimit.ToString
            chkQuirkLimit.Checked = MyCampaign.HasQuirkLimit
            txtQuirkLimit.Text = MyCampaign.QuirkLimit.ToString
            txtOtherPoints.Text = MyCampaign.OtherPoints.ToString
            txtOtherMoney.Text = MyCampaign.OtherMoney.ToString
            txtTL.Text = MyCampaign.BaseTL
            lblTotals.Text = "Total points: " & MyCampaign.TotalPoints & ", total money: " & MyCampaign.TotalMoney
        End Set
    End Property

    ''' <summary>The Tech Level trait first, then the Money trait when the character has one.</summary>
    Public Property Items() As Collection
        Get
            Return MyItems
        End Get
        Set(ByVal value As Collection)
            MyItems = value
            If MyItems IsNot Nothing AndAlso MyItems.Count > 0 Then txtTL.Text = CType(MyItems(1), GCATrait).DisplayScore
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        MyCampaign.Name = txtName.Text
        MyCampaign.BasePoints = Val(txtBasePoints.Text)
        MyCampaign.HasDisadLimit = chkDisadLimit.Checked
        MyCampaign.DisadLimit = Val(txtDisadLimit.Text)
        MyCampaign.HasQuirkLimit = chkQuirkLimit.Checked
        MyCampaign.QuirkLimit = Val(txtQuirkLimit.Text)
        MyCampaign.OtherPoints = Val(txtOtherPoints.Text)
        MyCampaign.OtherMoney = Val(txtOtherMoney.Text)
        MyCampaign.BaseTL = txtTL.Text.Trim
        If MyItems IsNot Nothing AndAlso MyItems.Count > 0 Then
            Dim tl As GCATrait = CType(MyItems(1), GCATrait)
            If tl.Owner IsNot Nothing AndAlso tl.DisplayScore <> txtTL.Text.Trim Then tl.SetScoreTo(Val(txtTL.Text))
        End If
        MyCampaign.Calculate()
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
