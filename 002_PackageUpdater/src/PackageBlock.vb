' A control that shows one package as a vertical stack: name, install status, description, update
' notes, a more-info link, a details panel and two checkboxes. Every text or image property setter
' and every child SizeChanged handler calls ResizeContents. ResizeContents restacks the enabled
' children and sets the block's height so it ends at one of the checkboxes. Checkbox changes and
' details-button clicks are raised as events that pass this block as sender, so one parent handler
' can serve many blocks. ShowAsUpdate and NoCheckBox are only read when ResizeContents runs, so it
' must be called after changing them.
Imports System.ComponentModel

Public Class PackageBlock
    ''' <summary>
    ''' Raised from chkInstallUpdate.CheckedChanged with the checkbox's new Checked value, and
    ''' likewise PackageCheckChanged for chkInstallPackage.
    ''' </summary>
    Public Event UpdateCheckChanged(ByVal sender As PackageBlock, ByVal IsChecked As Boolean)
    Public Event PackageCheckChanged(ByVal sender As PackageBlock, ByVal IsChecked As Boolean)
    Public Event DetailsButtonClicked(ByVal sender As PackageBlock)
#Region "Properties"
    ''' <summary>
    ''' These attributes list the property in the designer under Appearance and let the designer
    ''' save its value; the text lives in the label itself, not in a field.
    ''' </summary>
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Bindable(True), SettingsBindable(True)> _
    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Description("The name of the package.")> _
    Public Property PackageName() As String
        Get
            Return lblName.Text
        End Get
        Set(ByVal value As String)
            ' New text can change the label's size, so the block is restacked. If the label then
            ' fires SizeChanged, ResizeContents can run a second time.
            lblName.Text = value
            Me.ResizeContents()
        End Set
    End Property
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Bindable(True), SettingsBindable(True)> _
    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Description("The text specifying whether this package is installed or not.")> _
    Public Property InstalledOrNotText() As String
        Get
            Return lblInstalled.Text
        End Get
        Set(ByVal value As String)
            lblInstalled.Text = value
            Me.ResizeContents()
        End Set
    End Property
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Bindable(True), SettingsBindable(True)> _
    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Description("The image associated with whether this package is installed or not.")> _
    Public Property InstalledOrNotImage() As Image
        Get
            Return lblInstalled.Image
        End Get
        Set(ByVal value As Image)
            lblInstalled.Image = value
            Me.ResizeContents()
        End Set
    End Property
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Bindable(True), SettingsBindable(True)> _
    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Description("The description of the package.")> _
    Public Property Description() As String
        Get
            Return lblDescription.Text
        End Get
        Set(ByVal value As String)
            lblDescription.Text = value
            Me.ResizeContents()
        End Set
    End Property
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Bindable(True), SettingsBindable(True)> _
    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Description("The update notes for the package.")> _
    Public Property UpdateNotes() As String
        Get
            Return lblUpdateNotes.Text
        End Get
        Set(ByVal value As String)
            lblUpdateNotes.Text = value
            Me.ResizeContents()
        End Set
    End Property
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Bindable(True), SettingsBindable(True)> _
    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Description("The text for the checkbox for whether to install the package.")> _
    Public Property CheckBoxText() As String
        Get
            Return chkInstallUpdate.Text
        End Get
        Set(ByVal value As String)
            chkInstallUpdate.Text = value
            Me.ResizeContents()
        End Set
    End Property

    ''' <summary>
    ''' Chooses which checkbox ends the block in ResizeContents. Setting it does not relayout by
    ''' itself.
    ''' </summary>
    Private _ShowAsUpdate As Boolean = False  'Should it show up as an update or as a package
    Public Property ShowAsUpdate() As Boolean
        Get
            Return _ShowAsUpdate
        End Get
        Set(ByVal value As Boolean)
            _ShowAsUpdate = value
        End Set
    End Property
    ''' <summary>
    ''' When true, ResizeContents ends the block at the top of the chosen checkbox, which leaves
    ''' that checkbox below the visible area.
    ''' </summary>
    Private _NoCheckBox As Boolean = False
    Public Property NoCheckBox() As Boolean
        Get
            Return _NoCheckBox
        End Get
        Set(ByVal value As Boolean)
            _NoCheckBox = value
        End Set
    End Property
#End Region
#Region "Size Changes"
    ''' <summary>
    ''' Any child that grows or shrinks moves everything below it, so each SizeChanged handler
    ''' reruns the whole layout.
    ''' </summary>
    Private Sub lblDescription_SizeChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDescription.SizeChanged
        ResizeContents()
    End Sub
    Private Sub lblUpdateNotes_SizeChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUpdateNotes.SizeChanged
        ResizeContents()
    End Sub
    Private Sub lblInstalled_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInstalled.SizeChanged
        ResizeContents()
    End Sub
    Private Sub lblName_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblName.SizeChanged
        ResizeContents()
    End Sub
    Private Sub lblUpdateNotes_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ResizeContents()
    End Sub
    Private Sub lblError_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblError.SizeChanged
        ResizeContents()
    End Sub
    Private Sub chkInstallUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInstallUpdate.CheckedChanged
        RaiseEvent UpdateCheckChanged(Me, chkInstallUpdate.Checked)
    End Sub
    Private Sub chkInstallUpdate_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInstallUpdate.SizeChanged
        'Move other checkbox down
        ResizeContents()
    End Sub
    Private Sub chkInstallPackage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInstallPackage.CheckedChanged
        RaiseEvent PackageCheckChanged(Me, chkInstallPackage.Checked)
    End Sub
    Private Sub chkInstallPackage_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInstallPackage.SizeChanged
        ResizeContents()
    End Sub

    Private Sub btnDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        RaiseEvent DetailsButtonClicked(Me)
    End Sub

    Private Sub lnkMoreInfo_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkMoreInfo.LinkClicked
        ' Links.IndexOf finds the clicked link's position in the collection so that entry can be
        ' flagged as visited.
        lnkMoreInfo.Links(lnkMoreInfo.Links.IndexOf(e.Link)).Visited = True 'Mark the link that was clicked as visited

        Dim target As String = CStr(e.Link.LinkData)
        ' A link with no LinkData gets marked visited and nothing else happens.
        If target Is Nothing Then
            Return
        End If

        ' Targets starting with "www" or "http" are passed to Process.Start, which opens them with
        ' the shell's default handler. Any other value is only echoed in a message box.
        If target.StartsWith("www") OrElse target.StartsWith("http") Then
            System.Diagnostics.Process.Start(target)
        Else
            MessageBox.Show("Item clicked: " + target)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Walks the children top to bottom, placing each enabled one at the running height and adding
    ''' its height. The block's own height comes from the chosen checkbox's position, not from the
    ''' running total.
    ''' </summary>
    Public Sub ResizeContents()
        Dim targetWidth As Integer = 0
        Dim targetHeight As Integer = 0
        Dim currentHeight As Integer = 0

        ' Layout starts below the top padding.
        currentHeight += Me.Padding.Top

        'Need to resize all controls to t he correct size
        'Resizing a control resizes all of the ones below it
        'Then need to reposition all of them so that they're right.

        currentHeight += lblName.Height

        ' lblName is never moved, but its height is always counted. A disabled child is skipped:
        ' it keeps its old Top and takes no space, but it is not hidden. Example: Padding.Top 5
        ' and lblName.Height 20 put lblInstalled.Top at 25.
        If lblInstalled.Enabled = True Then
            lblInstalled.Top = currentHeight
            currentHeight += lblInstalled.Height
        End If

        If lblDescription.Enabled = True Then
            lblDescription.Top = currentHeight
            currentHeight += lblDescription.Height
        End If

        If lblUpdateNotes.Enabled = True Then
            lblUpdateNotes.Top = currentHeight
            currentHeight += lblUpdateNotes.Height
        End If
        If lnkMoreInfo.Enabled = True Then
            lnkMoreInfo.Top = currentHeight
            currentHeight += lnkMoreInfo.Height
        End If
        If pnlDetails.Enabled = True Then
            pnlDetails.Top = currentHeight
            currentHeight += pnlDetails.Height
        End If
        If chkInstallUpdate.Enabled = True Then
            chkInstallUpdate.Top = currentHeight
            currentHeight += chkInstallUpdate.Height
        End If
        If chkInstallPackage.Enabled = True Then
            chkInstallPackage.Top = currentHeight
            currentHeight += chkInstallPackage.Height
        End If

        ' Bottom is Top plus Height. Example: chkInstallUpdate.Top 120, Height 24 and
        ' Padding.Bottom 5 give a height of 149. With NoCheckBox the height is 125 instead, so the
        ' checkbox is cut off. Its back colour is set to match the block's, so any sliver left
        ' showing blends in. If that checkbox is disabled, its Top was not updated above, so the
        ' height uses its old position.
        If ShowAsUpdate = True Then
            targetHeight = chkInstallUpdate.Bottom + Me.Padding.Bottom
            If NoCheckBox = True Then
                chkInstallUpdate.BackColor = Me.BackColor
                targetHeight = chkInstallUpdate.Top + Me.Padding.Bottom
            End If
        Else
            targetHeight = chkInstallPackage.Bottom + Me.Padding.Bottom
            If NoCheckBox = True Then
                chkInstallPackage.BackColor = Me.BackColor
                targetHeight = chkInstallPackage.Top + Me.Padding.Bottom
            End If
        End If

        ' Changing Height resizes the block itself. Refresh then repaints right away so the new
        ' layout shows at once.
        Me.Height = targetHeight
        Me.Refresh()
    End Sub

End Class
