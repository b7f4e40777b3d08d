Imports GCA5Engine
''' <summary>
''' The export dialog (File > Export): lists a profile for each enabled export plugin (the plugin's
''' own name, plus its profiles saved in sheetoptions.prefs). On OK the chosen profile and its
''' plugin are in SelectedProfile and SelectedPlugin and Canceled is False.
''' </summary>
Public Class frmSelectExport

    ''' <summary>
    ''' Holds whatever collection was last given to Plugins; each entry is read as a PluginReference
    ''' when the list is built.
    ''' </summary>
    Private MyPlugins As Collection

    Public Property Canceled As Boolean = True
    Public Property SelectedProfile As ProfileName
    Public Property SelectedPlugin As PluginReference

    Private Class ExportItem
        ''' <summary>
        ''' Built fresh for each list line; the filter in the Plugins setter reads SheetName back
        ''' from the FullName set here to decide which plugin a saved profile belongs to.
        ''' </summary>
        Public ReadOnly Profile As New ProfileName
        Public ReadOnly Plugin As PluginReference
        Public Sub New(ByVal FullName As String, ByVal p As PluginReference)
            Profile.FullName = FullName
            Plugin = p
        End Sub
        Public Overrides Function ToString() As String
            Return Profile.FullName
        End Function
    End Class

    ''' <summary>Every plugin (PluginReference); only the enabled export plugins are offered.</summary>
    Public Property Plugins() As Collection
        Get
            Return MyPlugins
        End Get
        Set(ByVal value As Collection)
            MyPlugins = value
            ' Clearing first means that assigning Plugins again rebuilds the list instead of
            ' adding a second copy of every line.
            lstProfiles.Items.Clear()
            If MyPlugins Is Nothing Then Exit Property
            ' The section names in sheetoptions.prefs are read once per assignment and shared by
            ' every plugin's loop below.
            Dim sections As Collection = New SettingsManager(EngineConfig.BaseAppDataFolder & "sheetoptions.prefs").AllSectionNames
            For Each pr As PluginReference In MyPlugins
                ' Plugins that are not export sheets, and disabled ones, get no lines at all.
                If Not pr.IsExportSheet OrElse pr.IsDisabled Then Continue For
                ' The plugin's own name comes first, as its default profile, ahead of its saved
                ' profiles.
                lstProfiles.Items.Add(New ExportItem(pr.PluginName, pr))
                For Each s As String In sections
                    Dim item As New ExportItem(s, pr)
                    ' Comparing s with PluginName keeps the default line from being listed twice;
                    ' matching SheetName puts each saved profile only under the plugin it was
                    ' saved for.
                    If s <> pr.PluginName AndAlso item.Profile.SheetName = pr.PluginName Then lstProfiles.Items.Add(item)
                Next
            Next
            ' Selecting the first line raises SelectedIndexChanged, which enables OK and fills the
            ' description.
            If lstProfiles.Items.Count > 0 Then lstProfiles.SelectedIndex = 0
        End Set
    End Property

    Private Sub lstProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstProfiles.SelectedIndexChanged
        Dim item As ExportItem = TryCast(lstProfiles.SelectedItem, ExportItem)
        ' OK is enabled only while an export line is selected.
        btnOK.Enabled = item IsNot Nothing
        If item IsNot Nothing Then lblDescription.Text = item.Plugin.PluginName & " " & item.Plugin.PluginVersion & vbCrLf & item.Plugin.PluginDescription
    End Sub

    ''' <summary>
    ''' A double-click on the list also lands here, and it may happen with nothing selected, so the
    ''' guard below is needed.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click, lstProfiles.DoubleClick
        Dim item As ExportItem = TryCast(lstProfiles.SelectedItem, ExportItem)
        If item Is Nothing Then Exit Sub
        ' The caller receives the ProfileName object held by the list line itself.
        SelectedProfile = item.Profile
        SelectedPlugin = item.Plugin
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        ' Cancel hides the form and leaves Canceled True, which is how the caller tells it apart
        ' from OK.
        Me.Hide()
    End Sub

    Private Sub frmSelectExport_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' The buttons stay right-aligned in the bottom panel, 6 pixels apart, whatever the form's
        ' width.
        btnCancel.Left = pnlBottom.ClientSize.Width - btnCancel.Width - 6
        btnOK.Left = btnCancel.Left - btnOK.Width - 6
    End Sub
End Class
