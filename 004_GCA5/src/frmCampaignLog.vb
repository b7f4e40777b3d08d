Imports GCA5Engine
''' <summary>
''' Edits the character's campaign log: one row per entry (entry date, campaign date, caption,
''' points, money, notes). On OK the log is replaced and the campaign totals recalculated; the
''' totals are shown as the rows change.
''' </summary>
Public Class frmCampaignLog

    Private MyCampaign As CampaignInfo
    Public Property Canceled As Boolean = True

    Public Property CampaignInfo() As CampaignInfo
        Get
            Return MyCampaign
        End Get
        Set(ByVal value As CampaignInfo)
            MyCampaign = value
            gridLog.Rows.Clear()
            If MyCampaign Is Nothing Then Exit Property
            For Each e As LogEntry In MyCampaign.Log
                gridLog.Rows.Add(e.EntryDate, e.CampaignDate, e.Caption, e.CharPoints, e.CharMoney, e.Notes)
            Next
            ShowTotals()
        End Set
    End Property

    Private Function ReadLog() As Collection
        Dim log As New Collection
        For Each row As DataGridViewRow In gridLog.Rows
            If row.IsNewRow Then Continue For
            Dim e As New LogEntry
            e.EntryDate = CStr(If(row.Cells(0).Value, Now.ToShortDateString))
            e.CampaignDate = CStr(If(row.Cells(1).Value, ""))
            e.Caption = CStr(If(row.Cells(2).Value, ""))
            e.CharPoints = Val(If(row.Cells(3).Value, 0))
            e.CharMoney = Val(If(row.Cells(4).Value, 0))
            e.Notes = CStr(If(row.Cells(5).Value, ""))
            log.Add(e)
        Next
        Return log
    End Function

    Private Sub ShowTotals()
        Dim points, money As Double
        For Each e As LogEntry In ReadLog()
            points += e.CharPoints
            money += e.CharMoney
        Next
        lblTotals.Text = "  Logged points: " & points & "    Logged money: " & money
    End Sub

    ' Mono raises RowsRemoved as it rebuilds its new row when the grid is created, while the last
    ' entry counts as the new row; so the totals are taken again once the log shows.
    Private Sub gridLog_CellValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gridLog.CellValueChanged, gridLog.RowsRemoved, Me.Shown
        If MyCampaign IsNot Nothing Then ShowTotals()
    End Sub

    ' Mono never raises DefaultValuesNeeded; it raises UserAddedRow as the user enters the new row, with that row.
    Private Sub gridLog_DefaultValuesNeeded(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles gridLog.DefaultValuesNeeded, gridLog.UserAddedRow
        e.Row.Cells(0).Value = Now.ToShortDateString
        e.Row.Cells(3).Value = 0
        e.Row.Cells(4).Value = 0
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        gridLog.EndEdit()
        MyCampaign.Log = ReadLog()
        MyCampaign.Calculate()
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
