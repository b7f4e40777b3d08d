Option Explicit On

Imports System.ComponentModel
Imports C1.C1Preview
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports C1.Win.C1Report
Imports C1.Win.C1SuperTooltip
Imports GCA5.Interfaces
Imports GCA5Engine

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "PROPERTIES"

    ' The Sheet/Item & Power Editing Interface
    ' Manager objects and Editor object references
    Public WithEvents Sys As GCASystem

    Private WithEvents EngineConfig As ConfigEngine

#End Region


#Region "DECLARATIONS"

    Public Property WaitOnEvents As Boolean
    Private WithEvents ActivePrintDocument As C1PrintDocument   ' The most recently selected document in the Print Preview pane

#End Region


#Region "PRIVATE SUBROUTINES RE: DRAW CONTROL"

    ''' <summary>
    ''' Runs in a fixed order: window state, then preferences, then characters. Cleanup only happens
    ''' once every character has closed.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Remember the final state of the window.
        WindowsConfig.MainState = Me.WindowState
        ' Location and size are stored only in Normal state, so a maximized or minimized close
        ' keeps the last restored bounds.
        If Me.WindowState = FormWindowState.Normal Then
            WindowsConfig.MainLocation = Me.Location
            WindowsConfig.MainSize = Me.Size
        End If

        ' If you hold down Ctrl+Shift during close, don't save preferences.
        ' This can accidentally wipe them out!
        If My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
            GoTo IGNORE_PREFERENCE_SAVE_BUTTON_UP
        End If


        ' If the Safe Mode flag is set, warn the user of the consequences of
        ' saving preferences! This is not the right time to save preferences
        ' through this method, but if the user truly wants, he/she can.
        ' Trying to save preferences by screwing up the program past recognition
        ' just to be perverse is a perfectly acceptable way to get
        ' a stern warning. :)
        If SafeMode Then
            Select Case MsgBox("Do you want to overwrite your preferences?" & vbLf & vbLf _
                            & "You loaded in Safe Mode. Do you want to save your preferences " _
                            & "from this session over your existing preferences?", _
                            MsgBoxStyle.Critical Or MsgBoxStyle.Question _
                            Or MsgBoxStyle.YesNoCancel, "Overwrite Preferences?")
                Case MsgBoxResult.Yes
                    SaveProgramSettings(True)
                ' No closes the form without saving preferences.
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    ' Return now, do not save a thing.
                    e.Cancel = True
                    ' Cancel keeps the form open before any character is closed. The window state
                    ' above is already recorded.
                    Return
            End Select
        Else
            ' In normal mode, just save the preferences normally.  :)
            SaveProgramSettings()
        End If

' The Ctrl+Shift path rejoins here, so characters still close even when preferences are not saved.
IGNORE_PREFERENCE_SAVE_BUTTON_UP:

        'If there are any open engines, close them.
        CharacterCloseAll()

        'If any characters remain that were not approved to close, cancel the FormClosing Event
        If Sys.Characters.Count > 0 Then
            ' A character the user kept open stops the whole close. Notification removal and
            ' temp-file cleanup are skipped, and preferences are saved again on the next attempt.
            e.Cancel = True
            Exit Sub
        End If


        ' Disconnect from the update-listening service.
        NotifyTargetRemove(Me)

        ' Clean up the temporary files.
        CleanUpTempFiles()

    End Sub

#End Region

End Class
