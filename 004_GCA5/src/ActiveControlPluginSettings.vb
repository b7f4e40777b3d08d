#Region "Option statements"

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region "Imports statements"

Imports GCA5Engine

#End Region

''' -----------------------------------------------------------------------------
''' Project	 : GCA5.Interfaces
''' Class	 : ActiveControlPluginSettings
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Holds user settings for an ActiveControlPlugin instance
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class ActiveControlPluginSettings

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A new instance starts visible with one column; an empty StartupModeSetting means no startup
    ''' mode has been chosen.
    ''' </summary>
    Public Property Visible() As Boolean = True
    Public Property Columns() As Integer = 1
    Public Property StartupModeSetting() As String = ""

#Region "IO"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Save configuration settings
    ''' </summary>
    ''' <param name="SectionName">The XML section where the settings are saved.</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub SaveSettings(ByVal SectionName As String, ByVal UserSettings As SettingsManager)

        With UserSettings
            .BooleanValue(SectionName, "Visible", False) = Me.Visible
            .IntegerValue(SectionName, "Columns", 0) = Me.Columns
            ' An empty startup mode is never written, so it cannot overwrite a value already
            ' stored in the section.
            If Me.StartupModeSetting <> "" Then .StringValue(SectionName, "StartupModeSetting", "") = Me.StartupModeSetting
        End With
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Read configuration settings
    ''' </summary>
    ''' <param name="SectionName">The XML section where the settings are read.</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub ReadSettings(ByVal SectionName As String, ByVal UserSettings As SettingsManager)

        With UserSettings
            ' The current values are passed as defaults, so a missing entry keeps what the
            ' constructor or an earlier read set.
            Me.Visible = .BooleanValue(SectionName, "Visible", Me.Visible)
            Me.Columns = .IntegerValue(SectionName, "Columns", Me.Columns)

            ' Fall back to the current setting if the stored one is empty or not available
            Dim v5setting As String = ""
            If Me.StartupModeSetting = "" Then
                v5setting = .StringValue(SectionName, "StartupModeSetting", "")
            Else
                v5setting = .StringValue(SectionName, "StartupModeSetting", Me.StartupModeSetting)
            End If
            ' Empty is treated as "not set" here as in SaveSettings: a stored empty value never
            ' clears a non-empty current setting.
            If v5setting <> "" Then Me.StartupModeSetting = v5setting
        End With

    End Sub

#End Region

#Region "Copy"

    ''' <summary>
    ''' Target must not be Nothing. A new property has to be added here as well as in SaveSettings
    ''' and ReadSettings, or it is dropped when copying.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As ActiveControlPluginSettings)
        Target.Visible = Me.Visible
        Target.Columns = Me.Columns
        Target.StartupModeSetting = Me.StartupModeSetting
    End Sub

#End Region

End Class
