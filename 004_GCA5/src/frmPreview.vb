Imports GCA5Engine
Imports GCA5.Interfaces
Imports C1.C1Preview
''' <summary>
''' Print preview (File > Preview): Go generates the party's sheet for PrinterSheetProfile with its
''' sheet plugin, as the Sheet view does, and shows it. Another profile can be picked from the list;
''' Print opens the print dialog of the shown document.
''' </summary>
Public Class frmPreview

    ''' <summary>
    ''' ShowSheet searches this for the plugin whose PluginName matches the profile's SheetName,
    ''' ignoring case.
    ''' </summary>
    Public Property AvailablePlugins As Collection
    Public Property PrinterSheets As PrintSheetManager
    Public Property PrinterSheetProfiles As Collection
    ''' <summary>
    ''' Must be set before Go is called. Its FullName names the options and the list entry, and its
    ''' SheetName picks the plugin.
    ''' </summary>
    Public Property PrinterSheetProfile As ProfileName
    Public Property PageSettings As C1PageSettings
    Public Property Party As Party

    Private Doc As C1PrintDocument
    ''' <summary>
    ''' True while Go fills the profile list, so the selection events raised by that filling don't
    ''' regenerate the sheet.
    ''' </summary>
    Private Filling As Boolean = False

    ''' <summary>Fills the profile list and shows the sheet of PrinterSheetProfile.</summary>
    Public Sub Go()
        Filling = True
        cboProfiles.Items.Clear()
        For Each pn As ProfileName In PrinterSheetProfiles
            cboProfiles.Items.Add(pn.FullName)
        Next
        ' The current profile is added if it is missing from the list, so that it can still be
        ' shown as the selected item.
        If Not cboProfiles.Items.Contains(PrinterSheetProfile.FullName) Then cboProfiles.Items.Add(PrinterSheetProfile.FullName)
        cboProfiles.SelectedItem = PrinterSheetProfile.FullName
        Filling = False
        ShowSheet()
    End Sub

    Private Sub ShowSheet()
        Dim SheetName As String = PrinterSheetProfile.FullName
        Me.Text = "Print Preview - " & SheetName
        Dim Plugin As PluginReference = Nothing
        For Each pr As PluginReference In AvailablePlugins
            ' Both names are lowercased before comparing, and the first match wins.
            If pr.PluginName.ToLower = PrinterSheetProfile.SheetName.ToLower Then Plugin = pr : Exit For
        Next
        If Plugin Is Nothing Then
            ' With no plugin found, the previous document stays in the pane and Doc is not
            ' changed.
            Notify("The character sheet '" & PrinterSheetProfile.SheetName & "' wasn't found.", Priority.Warning)
            Exit Sub
        End If
        Dim Sheet As IPrinterSheet = CType(Plugin.PlugInObject, IPrinterSheet)
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The plugin folder is set and the options upgraded only when SheetOptionsAdded
            ' returns True. The options are loaded either way.
            If PrinterSheets.SheetOptionsAdded(SheetName) Then
                PrinterSheets.OptionsSheet(SheetName).PluginHomeFolder = Plugin.PluginPath
                PrinterSheets.SheetOptionsUpgrade(SheetName, Sheet)
            End If
            PrinterSheets.SheetOptionsLoad(SheetName, Sheet)
            PrinterSheets.SheetOptionsGetPrefs(SheetName)
            PrinterSheets.OptionsSheet(SheetName).InSheetView = False
            Doc = Sheet.GeneratePrinterDocument(Party, PageSettings, PrinterSheets.OptionsSheet(SheetName))
            Doc.DocumentInfo.Title = SheetName
            Doc.DocumentInfo.Subject = "Character Sheet"
            PreviewPane.Document = Doc
        Catch ex As Exception
            Notify("frmPreview: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.Warning)
        End Try
        ' This is reached after success and after a caught failure alike, so the wait cursor is
        ' always cleared.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cboProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboProfiles.SelectedIndexChanged
        If Filling OrElse cboProfiles.SelectedItem Is Nothing Then Exit Sub
        ' The new ProfileName is built from FullName alone, and ShowSheet then reads its SheetName
        ' to find the plugin.
        PrinterSheetProfile = New ProfileName With {.FullName = CStr(cboProfiles.SelectedItem)}
        ShowSheet()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        ' Printing does nothing until a document has been generated.
        If Doc IsNot Nothing Then Doc.PrintDialog()
    End Sub
End Class
