' Event handlers and public properties for the protection form, which shows a character's body
' image, armor and layers, hit locations and hit tables. Setting Character copies the character's
' default body type, hit table and body image into form fields and gathers loadouts, body, image
' and hit table data; Load then uses those fields to build the lists, body, grids and combos in a
' fixed order. Load restores window and splitter layout from frmMain.WindowsConfig and FormClosing
' writes it back. Drag-and-drop and the browse dialog both end in ChangeBodyImage, and the combo
' handlers ignore changes while Refreshing is set or no character is assigned.
Imports C1.Win.C1FlexGrid
Imports GCA5Engine
Imports GCA5Engine.modUIAssistance

Partial Public Class frmProtection
    Inherits System.Windows.Forms.Form

#Region "Properties"
    ''' <summary>
    ''' The setter copies the character's defaults into the form's fields before gathering data, and
    ''' Load later passes MyBodyImageFile to ChangeBodyImage, so assigning this before the form is
    ''' shown decides which image Load opens. If the default body image has no bitmap, MySourceImage
    ''' keeps its earlier value and only a notification is raised.
    ''' </summary>
    Public Property Character() As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            MyBodyTypeName = MyChar.DefaultBodyType
            MyCurrentHitTableName = MyChar.DefaultHitTable.Name
            MyBodyImageFile = MyChar.ActiveBodyImage.FullyQualifiedFileName
            If (MyChar.DefaultBodyImage.Image IsNot Nothing) Then
                MySourceImage = MyChar.DefaultBodyImage.Image
            Else
                Notify("BodyImage is Nothing", Priority.Normal)
            End If

            GatherAllMyLoadOuts()
            GatherMyBodyStore()
            GatherMyImageStore()
            GatherAllMyHitTables()
        End Set
    End Property

    ''' <summary>
    ''' btnOK sets this to False after saving, and FormClosing reads it when the user closes the
    ''' form.
    ''' </summary>
    Public Property Canceled() As Boolean
        Get
            Return _Canceled
        End Get
        Set(ByVal Value As Boolean)
            _Canceled = Value
        End Set
    End Property

    ''' <summary>
    ''' Both accessors expose the body image state for code that uses the form, returning the bitmap
    ''' in MySourceImage and the path in MyBodyImageFile.
    ''' </summary>
    Public Function CurrentBodyImage() As Bitmap
        Return MySourceImage
    End Function
    Public Function CurrentBodyImageFile() As String
        Return MyBodyImageFile
    End Function
#End Region

    ''' <summary>
    ''' Loading stays True while the controls are built and is cleared only just before the first
    ''' refresh.
    ''' </summary>
    Private Sub frmProtection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Loading = True
        ' In tablet mode the form takes the main window's bounds and ignores any saved geometry.
        If frmMain.DisplayConfig.InTabletMode Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            ' Saved location and size are used only when both width and height are positive, so a
            ' zero size leaves the designer bounds; the saved window state is applied either way.
            If frmMain.WindowsConfig.ProtectionSize.Width > 0 Then
                If frmMain.WindowsConfig.ProtectionSize.Height > 0 Then
                    Me.Location = frmMain.WindowsConfig.ProtectionLocation
                    Me.Size = frmMain.WindowsConfig.ProtectionSize
                End If
            End If
            Me.WindowState = frmMain.WindowsConfig.ProtectionState
        End If

        ' The ratio to the default 8.25pt font scales images with the font; a 12.375pt font gives
        ' 1.5 and an 8.25pt font gives 1.
        ImageScaleFactor = Me.Font.Size / 8.25

        Me.tabArmor.VisualStyle = C1.Win.C1Command.VisualStyle.VS2010

        If modFuncs.UIConfig.HideProtectDollExplainer Then blockExplainer.Hide()
        If modFuncs.UIConfig.HideHitLocationsExplainer Then blockHitTableExplainer.Hide()
        If modFuncs.UIConfig.HideProtectOptionsExplainer Then blockExplainerChecks.Hide()

        ' The size routines run before RowHeight and LayersRowHeight are copied into the list
        ' boxes' ItemHeight.
        SetListSizes()
        SetOtherListSizes()

        lstArmor.ItemHeight = RowHeight
        lstOtherSources.ItemHeight = RowHeight

        SetLayersListSizes()

        lstLayers.ItemHeight = LayersRowHeight

        ' The body image is chosen before the lists, body and grids are built, using the path
        ' taken from the character in the Character setter.
        CreateMyProtectionWindow()

        CreateAvailableBodyImages()
        ChangeBodyImage(MyBodyImageFile)

        CreateLoadOutsListBox()

        CreateLayersListbox()
        CreateActiveShields()
        CreateOtherSourcesListings()

        CreateBody()

        CreateLocationsGrid()

        CreateHitTablesCombo()
        CreateHitTablesGrids()

        ' Each load starts with "+" as the layer separator; btnNoPlusses changes it through
        ' ChangeLayerSeperator.
        SetLayerSeparator("+")

        ' A saved splitter distance can be out of range for the current form size, so the
        ' exception is caught and reported at low priority and loading goes on.
        Try
            Me.splitPaperdoll.SplitterDistance = frmMain.WindowsConfig.ProtectionLayerPaneSplitterDistance
        Catch ex As Exception
            Notify("frmProtection_Load: Tried setting 'splitPaperdoll.SplitterDistance' to '" & frmMain.WindowsConfig.ProtectionLayerPaneSplitterDistance & "' and an exception was raised.", Priority.Low)
        End Try

        Try
            ' The armor splitter is restored only when a positive distance was saved.
            If frmMain.WindowsConfig.ProtectionArmorPaneSplitterDistance > 0 Then
                Me.splitArmor.SplitterDistance = frmMain.WindowsConfig.ProtectionArmorPaneSplitterDistance
            End If
        Catch ex As Exception
            Notify("frmProtection_Load: Tried setting 'splitArmor.SplitterDistance' to '" & frmMain.WindowsConfig.ProtectionArmorPaneSplitterDistance & "' and an exception was raised.", Priority.Low)
        End Try


        ' The check box mirrors the saved fit-to-window setting before ScaleBody runs with the
        ' same flag.
        ImageScaling = modFuncs.UIConfig.ScaleProtectImageToFit
        If ImageScaling Then
            chkFitImage.Checked = True
        Else
            chkFitImage.Checked = False
        End If

        Call ScaleBody()
        ' With Loading cleared, the display and body parts are refreshed and the saved pane
        ' orientation is applied last.
        Loading = False
        RefreshDisplay()
        RefreshBodyParts()
        SetOrientation(frmMain.WindowsConfig.ProtectionLayerPaneOrientation)

        ' Dropping is turned on only after setup, so no drop can arrive while the form is still
        ' being built.
        Me.AllowDrop = True
    End Sub

    ''' <summary>
    ''' Layout is saved on every close, including Cancel. Location and size are stored only in the
    ''' Normal state so minimized or maximized bounds are not kept, and tablet mode skips window
    ''' geometry but still saves splitters, orientation and image scaling.
    ''' </summary>
    Private Sub frmProtection_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If frmMain.DisplayConfig.InTabletMode Then

        Else
            frmMain.WindowsConfig.ProtectionState = Me.WindowState
            If Me.WindowState = FormWindowState.Normal Then
                frmMain.WindowsConfig.ProtectionLocation = Me.Location
                frmMain.WindowsConfig.ProtectionSize = Me.Size
            End If
        End If
        frmMain.WindowsConfig.ProtectionLayerPaneSplitterDistance = Me.splitPaperdoll.SplitterDistance
        frmMain.WindowsConfig.ProtectionLayerPaneOrientation = Me.splitPaperdoll.Orientation

        frmMain.WindowsConfig.ProtectionArmorPaneSplitterDistance = Me.splitArmor.SplitterDistance


        UIConfig.ScaleProtectImageToFit = ImageScaling

        'Check the reason for the user's action. Proceed only if closing on user input
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                'Determine whether user want's to save information, cancel or not.
                If Canceled = True Then
                    Exit Select
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Only names ending in .bmp, .gif, .jpg, .png or .tif, in any letter case, are collected;
    ''' other dropped files are ignored.
    ''' </summary>
    Private Sub frmProtection_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fileList() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            Dim ImageCol As New Collection
            Dim validCol As New Collection
            Dim fix As String
            For Each fix In fileList
                If fix.ToLower().EndsWith(".bmp") OrElse _
                    fix.ToLower().EndsWith(".gif") OrElse _
                    fix.ToLower().EndsWith(".jpg") OrElse _
                    fix.ToLower().EndsWith(".png") OrElse _
                    fix.ToLower().EndsWith(".tif") Then
                    validCol.Add(fix)
                End If
            Next
            If validCol.Count > 0 Then

                Dim currentfile As String = ""

                'the following code ensures the last valid image will be the used one
                Dim x As Int32, image As Bitmap
                ' The Collection is 1-based and is walked backward so the last valid file wins.
                ' Dropping a.png, b.txt and c.jpg gives {a.png, c.jpg}; c.jpg is tried first and
                ' a.png is used only if c.jpg fails to load. Each test bitmap is disposed at once
                ' because ChangeBodyImage is given the path, not the bitmap.
                For x = validCol.Count To 1 Step -1
                    currentfile = validCol(x)
                    image = GetBitmapImage(currentfile)
                    If image IsNot Nothing Then
                        image.Dispose()
                        ChangeBodyImage(currentfile)
                        Exit Sub
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' The Copy effect is set as soon as one file has an accepted extension; otherwise the effect
    ''' is left unchanged.
    ''' </summary>
    Private Sub frmProtection_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fileList() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            Dim fix As String
            For Each fix In fileList
                If fix.ToLower().EndsWith(".bmp") OrElse _
                    fix.ToLower().EndsWith(".gif") OrElse _
                    fix.ToLower().EndsWith(".jpg") OrElse _
                    fix.ToLower().EndsWith(".png") OrElse _
                    fix.ToLower().EndsWith(".tif") Then
                    e.Effect = DragDropEffects.Copy
                    Exit For
                End If
            Next
        End If
    End Sub

#Region "UI"

    ''' <summary>
    ''' Any change to these check boxes hides the explainer and stores the hide flag, so unchecking
    ''' does not bring the panel back.
    ''' </summary>
    Private Sub chkExplainer_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkExplainer.CheckedChanged
        blockExplainer.Hide()
        UIConfig.HideProtectDollExplainer = True
    End Sub
    Private Sub chkHitLocationsExplainer_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkHitLocationsExplainer.CheckedChanged
        blockHitTableExplainer.Hide()
        UIConfig.HideHitLocationsExplainer = True
    End Sub
    Private Sub chkExplainerChecks_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkExplainerChecks.CheckedChanged
        blockExplainerChecks.Hide()
        UIConfig.HideProtectOptionsExplainer = True
    End Sub
    ''' <summary>
    ''' The dialog opens in the user image folder and is owned by frmMain; on OK the chosen path
    ''' goes to ChangeBodyImage, while the body image combo passes an index instead.
    ''' </summary>
    Private Sub btnImageBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnImageBrowse.Click
        Dim OpenImages As New OpenFileDialog
        OpenImages.InitialDirectory = EngineConfig.UserImageBin

        OpenImages.Filter = "Image Files (*.png;*.bmp;*.jpg;*.jpeg)|*.png;*.bmp;*.jpg;*.jpeg|All files (*.*)|*.*"

        OpenImages.FilterIndex = 1

        OpenImages.Multiselect = False
        OpenImages.RestoreDirectory = True
        OpenImages.ShowReadOnly = True

        If OpenImages.ShowDialog(frmMain) = System.Windows.Forms.DialogResult.OK Then
            ChangeBodyImage(OpenImages.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Changes are saved before the form closes; btnCancel closes without calling SaveEverything.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'If there are items to save, Then save them
        SaveEverything()
        'Set this boolean to false, meaning NO, don't Cancel
        Canceled = False
        'The user wants to save changes, so proceed.
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The description is applied once the text box has passed validation, which usually happens
    ''' when focus leaves it.
    ''' </summary>
    Private Sub txtBodyDescription_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBodyDescription.Validated
        ChangeBodyDescription(txtBodyDescription.Text)
    End Sub
    Private Sub txtHitTableDescription_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHitTableDescription.Validated
        ChangeHitTableDescription(txtHitTableDescription.Text)
    End Sub
    Private Sub btnNoPlusses_Click(sender As System.Object, e As System.EventArgs) Handles btnNoPlusses.Click
        ChangeLayerSeperator()
    End Sub
    Private Sub btnOrientation_Click(sender As System.Object, e As System.EventArgs) Handles btnOrientation.Click
        ChangeOrientation()
    End Sub
    Private Sub btnResetLocations_Click(sender As System.Object, e As System.EventArgs) Handles btnResetLocations.Click
        ResetLocationInfoToDefaults()
    End Sub
    Private Sub btnImportFrom_Click(sender As System.Object, e As System.EventArgs) Handles btnImportFrom.Click
        ImportLocationInfo()
    End Sub
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        SaveBodyToFile()
    End Sub
    ''' <summary>
    ''' This toolbar item calls ResetLocations, while btnResetLocations and toolbitReset call
    ''' ResetLocationInfoToDefaults.
    ''' </summary>
    Private Sub toolbitResetLocations_Click(sender As System.Object, e As System.EventArgs) Handles toolbitResetLocations.Click
        ResetLocations()
    End Sub
    Private Sub toolbitSave_Click(sender As System.Object, e As System.EventArgs) Handles toolbitSave.Click
        SaveBodyToFile()
    End Sub
    Private Sub toolbitCoy_Click(sender As System.Object, e As System.EventArgs) Handles toolbitCoy.Click
        ImportLocationInfo()
    End Sub
    Private Sub toolbitReset_Click(sender As System.Object, e As System.EventArgs) Handles toolbitReset.Click
        ResetLocationInfoToDefaults()
    End Sub

    ''' <summary>
    ''' The Enter handlers keep the selection exclusive: entering the armor or other-sources list
    ''' clears the layers selection, and entering the layers list clears both others.
    ''' </summary>
    Private Sub lstArmor_Enter(sender As Object, e As System.EventArgs) Handles lstArmor.Enter
        lstLayers.SelectedIndex = -1
    End Sub

    Private Sub lstLayers_Enter(sender As Object, e As System.EventArgs) Handles lstLayers.Enter
        lstArmor.SelectedIndex = -1
        lstOtherSources.SelectedIndex = -1
    End Sub

    Private Sub lstOtherSources_Enter(sender As Object, e As System.EventArgs) Handles lstOtherSources.Enter
        lstLayers.SelectedIndex = -1
    End Sub

    Private Sub lstOtherSources_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOtherSources.SelectedIndexChanged
        ShowOtherSourcesInfo()
    End Sub

    Private Sub lstArmor_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstArmor.Resize
        SetListSizes()
        lstArmor.Invalidate()
    End Sub

    Private Sub lstArmor_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstArmor.DoubleClick
        ChangeArmorItemStatus()
    End Sub

    ''' <summary>
    ''' A click left of IconColWidth, on the icon column, toggles the item's status just as a
    ''' double-click anywhere on the row does.
    ''' </summary>
    Private Sub lstArmor_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstArmor.MouseClick
        If e.X < IconColWidth Then
            ChangeArmorItemStatus()
        End If
    End Sub

    Private Sub lstArmor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstArmor.SelectedIndexChanged
        ShowCharacterInfo()
    End Sub

    ''' <summary>
    ''' These combo handlers do nothing with no character or while Refreshing is set, so refilling a
    ''' combo from code does not change the character.
    ''' </summary>
    Private Sub cmbHitTables_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbHitTables.SelectedIndexChanged
        If MyChar Is Nothing Then Exit Sub
        If Refreshing Then Exit Sub
        ChangeHitTable(cmbHitTables.SelectedIndex)
    End Sub

    Private Sub cmbLoadOuts_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLoadOuts.SelectedIndexChanged
        If MyChar Is Nothing Then Exit Sub
        If Refreshing Then Exit Sub
        ChangeLoadOut(cmbLoadOuts.SelectedIndex)
    End Sub

    Private Sub cmbBodyTypes_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBodyTypes.SelectedIndexChanged
        If MyChar Is Nothing Then Exit Sub
        If Refreshing Then Exit Sub
        Call ChangeBodyType(cmbBodyTypes.SelectedIndex)
    End Sub

    Private Sub cmbBodyImages_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBodyImages.SelectedIndexChanged
        If MyChar Is Nothing Then Exit Sub
        If Refreshing Then Exit Sub
        ChangeBodyImage(cmbBodyImages.SelectedIndex)
    End Sub

    ''' <summary>
    ''' All drawing of the panel is left to PaintBackerImage with the panel's Graphics.
    ''' </summary>
    Private Sub pnlDisplay_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlDisplay.Paint
        PaintBackerImage(e.Graphics)
    End Sub

    ''' <summary>
    ''' A click on the panel clears the selection unless m_ActionPerformed shows that the click
    ''' already did something else.
    ''' </summary>
    Private Sub pnlDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlDisplay.Click
        If m_ActionPerformed Then Exit Sub
        ClearSelected()
    End Sub

#End Region

End Class
