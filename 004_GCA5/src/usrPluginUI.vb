''' <summary>
''' A user control that shows one plugin's name, description, path, version and capability icons,
''' and lets the user enable or disable it. Assigning Plugin calls RefreshForm, which fills the
''' labels and sets the icons and colours from the plugin's flags. The enable/disable button flips
''' IsDisabled and calls RefreshForm again. Two resize handlers size the control and DisplayBlock to
''' each other: DisplayBlock's size sets the control's client area, and the control's width sets
''' DisplayBlock's width.
''' </summary>
Public Class usrPluginUI

    ''' <summary>
    ''' RefreshForm and the button handler both read this field without a null check, so Plugin must
    ''' be set before the button is clicked.
    ''' </summary>
    Dim MyPlugin As PluginReference
    Friend Property Plugin() As PluginReference
        Get
            Return Me.MyPlugin
        End Get
        Set(ByVal value As PluginReference)
            MyPlugin = value
            ' Every assignment redraws the control, so the caller never needs a separate refresh
            ' call.
            Me.RefreshForm()
        End Set
    End Property
    Private Sub DisplayBlock_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayBlock.SizeChanged
        ' DisplayBlock's size becomes the control's client area, so the control grows and shrinks
        ' with its content.
        Me.ClientSize = DisplayBlock.Size
    End Sub

    Private Sub usrPluginUI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub usrPluginUI_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Only the width is pushed back down, so DisplayBlock still decides its own height.
        DisplayBlock.Width = ClientSize.Width
    End Sub

    Private Shared Function SwapImage(ByVal oldImage As Image, ByVal resource As Image) As Image
        ' The caller gets a new Bitmap copied from the resource; the resource and the image being
        ' replaced are both disposed, so neither may be used after this call.
        Dim result As New Bitmap(resource)
        resource.Dispose()
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Return result
    End Function

    Private Sub RefreshForm()
        Me.DisplayBlock.Title = Me.MyPlugin.PluginName
        Me.DisplayBlock.Prompt = Me.MyPlugin.PluginDescription
        Me.lblPath.Text = Me.MyPlugin.PluginPath

        Me.lblVersion.Text = Me.MyPlugin.PluginVersion
        ' Disabled plugins get grey icons, a plus icon on the button and grey colours.
        If Me.MyPlugin.IsDisabled Then
            Me.lblIsBasicPlugin.Image = SwapImage(Me.lblIsBasicPlugin.Image, My.Resources.alpha_24_plugin_disabled)
            Me.lblIsBuiltIn.Image = SwapImage(Me.lblIsBuiltIn.Image, My.Resources.alpha_24_pin_disabled)
            Me.lblIsControl.Image = SwapImage(Me.lblIsControl.Image, My.Resources.alpha_24_flow_left_to_right_breaks_disabled)
            Me.lblIsExportSheet.Image = SwapImage(Me.lblIsExportSheet.Image, My.Resources.alpha_24_export_disabled)
            Me.lblIsPrintSheet.Image = SwapImage(Me.lblIsPrintSheet.Image, My.Resources.alpha_24_print_disabled)
            Me.btnEnableDisable.Image = SwapImage(Me.btnEnableDisable.Image, My.Resources.alpha_16_plus)
            Me.btnEnableDisable.Text = "Enable this plugin"

            ' Change the styles of the control to look "disabled"
            Me.DisplayBlock.BoxColor = Color.Gainsboro
            Me.DisplayBlock.TitleBackColor = Color.Gainsboro
            Me.DisplayBlock.TitleForeColor = Color.Black
            Me.DisplayBlock.PromptBackColor = Color.WhiteSmoke
            Me.DisplayBlock.PromptForeColor = Color.Black
        Else
            Me.lblIsBasicPlugin.Image = SwapImage(Me.lblIsBasicPlugin.Image, My.Resources.alpha_24_plugin)
            Me.lblIsBuiltIn.Image = SwapImage(Me.lblIsBuiltIn.Image, My.Resources.alpha_24_pin_red)
            Me.lblIsControl.Image = SwapImage(Me.lblIsControl.Image, My.Resources.alpha_24_flow_left_to_right_breaks)
            Me.lblIsExportSheet.Image = SwapImage(Me.lblIsExportSheet.Image, My.Resources.alpha_24_export)
            Me.lblIsPrintSheet.Image = SwapImage(Me.lblIsPrintSheet.Image, My.Resources.alpha_24_print)
            Me.btnEnableDisable.Image = SwapImage(Me.btnEnableDisable.Image, My.Resources.alpha_16_cross)
            Me.btnEnableDisable.Text = "Disable this plugin"
            ' Enabled print or export sheet plugins are drawn green; every other enabled plugin is
            ' drawn blue.
            If Me.MyPlugin.IsPrintSheet OrElse Me.MyPlugin.IsExportSheet Then
                Me.DisplayBlock.BoxColor = Color.Green
                Me.DisplayBlock.TitleBackColor = Color.Green
                Me.DisplayBlock.PromptBackColor = Color.Honeydew
            Else
                Me.DisplayBlock.BoxColor = Color.Blue
                Me.DisplayBlock.TitleBackColor = Color.Blue
                Me.DisplayBlock.PromptBackColor = Color.AliceBlue
            End If
            Me.DisplayBlock.TitleForeColor = Color.White
            Me.DisplayBlock.PromptForeColor = Color.Black
        End If
        If Not Me.MyPlugin.IsPrintSheet Then Me.lblIsPrintSheet.Hide()
        If Not Me.MyPlugin.IsExportSheet Then Me.lblIsExportSheet.Hide()
        If Not Me.MyPlugin.IsControl Then Me.lblIsControl.Hide()
        If Not Me.MyPlugin.IsBuiltIn Then
            ' The built-in label is also taken out of DisplayBlock's control collection as well as
            ' hidden.
            Me.DisplayBlock.Controls.Remove(lblIsBuiltIn)
            Me.lblIsBuiltIn.Hide()
        End If

        ' The basic-plugin icon stays visible only when the plugin is not a print sheet, an export
        ' sheet or a control.
        If Me.MyPlugin.IsPrintSheet OrElse Me.MyPlugin.IsExportSheet OrElse Me.MyPlugin.IsControl Then
            Me.lblIsBasicPlugin.Hide()
        End If
        ' The panel is resized to fit only the icons that are still visible.
        Me.pnlIcons.Size = Me.pnlIcons.PreferredSize
        If Me.MyPlugin.PluginPath = "" Then
            Me.lblPath.Visible = False
        Else
            Me.lblPath.Visible = True
        End If
    End Sub

    Private Sub btnEnableDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnableDisable.Click
        ' After the flag is flipped, RefreshForm updates the icons, colours and button text to
        ' match the new state.
        If MyPlugin.IsDisabled Then
            MyPlugin.IsDisabled = False
        Else
            MyPlugin.IsDisabled = True
        End If
        Me.RefreshForm()
    End Sub
End Class
