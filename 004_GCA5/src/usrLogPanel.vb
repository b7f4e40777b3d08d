' A user control that shows a scrolling, color-coded log in a rich text box, with buttons to copy,
' clear and close it. LogPrint appends each entry on its own line, colors it by priority and
' scrolls to the end; it can also echo the entry to the main form's debug output. The close button
' only raises CloseButtonClicked, so the host decides what closing means. A font change resets the
' box to the panel's font and raises it to UIConfig's minimum size if needed.
Option Strict On
Option Explicit On

Imports GCA5Engine

Public Class usrLogPanel

#Region "Declarations"
    Public Event CloseButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' When True, LogPrint also echoes each entry to frmMain.DebugRunPrint.
    ''' </summary>
    Public Property DebugPrintEntries As Boolean = True
    Public Property WordWrap() As Boolean
        Get
            Return rtfLog.WordWrap
        End Get
        Set(ByVal value As Boolean)
            rtfLog.WordWrap = value
        End Set
    End Property
#End Region


#Region "Events"

    Private Sub btnLogCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogCopy.Click
        LogCopy()
    End Sub
    Private Sub btnLogClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogClear.Click
        LogClear()
    End Sub
    Private Sub btnCloseLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCloseLog.Click
        LogClose()
    End Sub

    Private Sub usrLogPanel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        ' Setting Font to Nothing makes the box take the panel's new font again; the check below
        ' then enlarges it if it is under the configured minimum.
        rtfLog.Font = Nothing

        If Not UIConfig Is Nothing Then
            If rtfLog.Font.SizeInPoints < UIConfig.PreferredRTFMinimumFontSize Then
                rtfLog.Font = New Font(rtfLog.Font.Name, UIConfig.PreferredRTFMinimumFontSize)
            End If
        End If
    End Sub

#End Region

#Region "Methods"

    Public Sub LogPrint(ByVal LogText As String, Optional ByVal Priority As Priority = GCA5Engine.Priority.None)
        Dim Postition As Integer = 0
        Dim Length As Integer = 0
        If DebugPrintEntries Then frmMain.DebugRunPrint((LogText))
        ' The line break goes only between entries, so the log never opens with a blank line.
        If rtfLog.TextLength > 0 Then rtfLog.AppendText(vbCrLf)
        rtfLog.SelectionStart = rtfLog.TextLength
        ' The start and length of the new text are kept so that only this entry is recolored.
        Postition = rtfLog.TextLength
        Length = LogText.Length
        rtfLog.AppendText(LogText)

        rtfLog.SelectionStart = Postition
        rtfLog.SelectionLength() = Length
        Select Case Priority
            Case Priority.Critical
                rtfLog.SelectionColor() = System.Drawing.Color.Red
            Case Priority.High
                rtfLog.SelectionColor() = System.Drawing.Color.Green
            Case Priority.Normal
                rtfLog.SelectionColor() = System.Drawing.Color.Blue
            Case Priority.Low
                rtfLog.SelectionColor() = System.Drawing.Color.Orange
            Case Else
                rtfLog.SelectionColor() = System.Drawing.Color.Black
        End Select

        ' Collapsing the selection at the end and resetting the color to black stops the next
        ' append from taking this entry's color. It also leaves the caret where ScrollToCaret
        ' shows the newest line.
        rtfLog.SelectionStart() = rtfLog.TextLength
        rtfLog.SelectionLength() = 0
        rtfLog.SelectionColor() = System.Drawing.Color.Black
        rtfLog.ScrollToCaret()
    End Sub

    Public Sub LogClear()
        rtfLog.Clear()
    End Sub

    Public Sub LogCopy()
        ' This copies the whole log, not just what the user selected, and leaves all text
        ' selected.
        rtfLog.SelectAll()
        rtfLog.Copy()
    End Sub

    Private Sub LogClose()
        RaiseEvent CloseButtonClicked(Me, New System.EventArgs)
    End Sub

#End Region
End Class
