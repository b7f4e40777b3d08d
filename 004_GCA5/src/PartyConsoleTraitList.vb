Option Explicit On

Imports GCA5Engine
Public Class PartyConsoleTraitList

#Region "Member Variables"

    Private LineHeight As Integer = 16
    Private ellipsisWidth As Integer = 0
    Private minColWidth As Integer = 0

    ' minimum button height, the button height will be the font height or this minimum,
    ' whichever bigger. The line height will be MAX (MinButton Height, Font Height)
    Private MinButtonHeight As Integer = 20

    Private numCols As Integer = 0
    ''' <summary>
    ''' Column arrays are 1-based. Slot 0 stays zero-width, so column 1 starts at ColLefts(0) +
    ''' ColWidths(0) = 0.
    ''' </summary>
    Private ColLefts(0) As Integer
    Private ColWidths(0) As Integer
    Private ColAligns(0) As StringAlignment

    Private MyTraits As Collection
    Private MyButtons As Collection
    Private MyColorProfile As New BoxSettingsTraits
    Private MyChar As GCACharacter

    Private MyConsoleBlockData As GMConsoleContainer

    ' the RollMade event is raised at the end of ApplyRoll
    ' the form that owns this control, notifies that forms that
    ' show the rollable stuff that a new roll is available
    Public Event RollMade(ByVal sender As Object)

    ' The ItemSelected event is raised whenever an item is selected
    ' either directly by clicking on an item in the list, or because
    ' an item was rolled. When the item is selected by refresh from
    ' the owning form, no event is generated
    Public Event ItemSelected(ByVal SelectedItem As GCATrait, ByVal sender As Object)

    ' The selected item gets put here 
    Private MySelectedItem As GCATrait

    Private MyTitle As String = ""

    ' should the alternating lines in this console be shaded?
    Public Property ShadeAltLines As Boolean = True
    Private MyBorderWidth As Integer = 3
    Public Property DesiredSize As New Drawing.Size(160, 100)
    Private MyListTypes As Collection
    Private MyExtraBottomPadding As Integer = 1

#End Region

#Region "Properties"
    Public Property ConsoleBlockData() As GMConsoleContainer
        Get
            Return MyConsoleBlockData
        End Get
        Set(ByVal value As GMConsoleContainer)
            MyConsoleBlockData = value
            ' The colour profile is reset even when the container is cleared.
            MyColorProfile = EngineConfig.SystemBoxColors.LibraryTraitColors

            If MyConsoleBlockData Is Nothing Then
                Exit Property
            End If

            MyChar = MyConsoleBlockData.Character

            ' rebuild the form with the new character data
            BuildForm()

            ' adjust the form layout
            AdjustLayout()
        End Set
    End Property

    Public Property SelectedItem() As GCATrait
        Get
            Return MySelectedItem
        End Get
        Set(ByVal value As GCATrait)
            ' if we have already selected it then bale
            ' The idea is to not double select this item
            ' if it has been already selected. While something
            ' may have changed in the underlying trait, we
            ' are not going to find that here
            If Not value Is Nothing AndAlso Not MySelectedItem Is Nothing Then
                ' Reselecting a trait with the same IDKey that is still highlighted does nothing and raises no event.
                If MySelectedItem.IDKey = value.IDKey AndAlso lstBox.SelectedIndex >= 0 Then
                    Exit Property
                End If
            End If

            ' is the item already in the list
            If Not MyTraits Is Nothing Then
                ' Selection is found by CollectionKey in MyTraits, then matched by IDKey among the
                ' list rows. A trait that is not listed clears the selection.
                If value IsNot Nothing AndAlso MyTraits.Contains(value.CollectionKey) Then
                    ' overwrite the item
                    MySelectedItem = value

                    ' find and select the item
                    Dim i As Integer
                    Dim mThingy As GCATrait
                    Dim c As Integer = lstBox.Items.Count
                    For i = 1 To c
                        mThingy = DirectCast(lstBox.Items(i - 1), GCATrait)

                        ' is it our item
                        If mThingy.IDKey = MySelectedItem.IDKey Then
                            ' Changing SelectedIndex raises SelectedIndexChanged, so
                            ' lstBox_SelectedIndexChanged runs and raises ItemSelected.
                            lstBox.SelectedIndex = i - 1
                            Exit For
                        End If
                    Next
                Else
                    MySelectedItem = Nothing
                    ' With no selected item, lstBox_SelectedIndexChanged exits early, so clearing
                    ' raises no ItemSelected.
                    lstBox.SelectedIndex = -1
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Title() As String
        Get
            Return MyTitle
        End Get
        Set(ByVal value As String)
            MyTitle = value
            AdjustLayout()
        End Set
    End Property

    Public Property BorderWidth() As Integer
        Get
            Return MyBorderWidth
        End Get
        Set(ByVal value As Integer)
            ' This takes effect on the next AdjustLayout, for example through Title, a resize or
            ' UpdateYourDirtyItems.
            MyBorderWidth = value
        End Set
    End Property

    Public Property ListTypes() As Collection
        Get
            Return MyListTypes
        End Get
        Set(ByVal value As Collection)
            ' A new set of types needs Rebuild, because the traits and buttons are collected in
            ' BuildForm.
            MyListTypes = value
        End Set
    End Property

    Public Property ExtraBottomSpacing() As Integer
        Get
            Return MyExtraBottomPadding
        End Get
        Set(ByVal value As Integer)
            MyExtraBottomPadding = value
        End Set
    End Property
#End Region

#Region "Events"
    Private Sub lblHeader_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHeader.FontChanged
        ' the header font has changed so we need to adjust the layout
        AdjustLayout()
    End Sub

    Private Sub PartyConsoleTraitList_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    Private Sub PartyConsoleTraitList_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        AdjustLayout()
    End Sub

    Private Sub lstBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SizeChanged
        ' lets adjust our layout
        AdjustLayout()
    End Sub

    Private Sub lstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        ' is there actually a selection?
        If lstBox.SelectedItem Is Nothing Then
            Exit Sub
        End If

        ' set the selected item
        MySelectedItem = DirectCast(lstBox.SelectedItem, GCATrait)

        ' raise the ItemSelected Event
        RaiseEvent ItemSelected(MySelectedItem, Me)
    End Sub

    ' Note that the roll buttons are triggered by clicking on them
    Private Sub RollButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' stop that button from being all primary color and annoying
        Dim buttonMe As Button = DirectCast(sender, Button)
        ' Removing the image lets the rolled total show as the button text.
        buttonMe.Image = Nothing

        ' get the trait
        Dim myTrait As GCATrait = DirectCast(buttonMe.Tag, GCATrait)

        ' roll up some weird stats
        Dim TheRoll As Integer = 0
        Dim d As Integer = 0
        Dim r As String = ""
        Dim c As Integer
        For c = 1 To 3
            ' Rnd returns a value in [0, 1), so this yields a whole die face from 1 to 6. Three
            ' dice give totals from 3 to 18; for example, 4, 2 and 6 give r = "4+2+6" and TheRoll
            ' = 12.
            d = CInt(Int((6 * Rnd()) + 1))
            If r = "" Then
                r = "" & CStr(d)
            Else
                r = r + "+" & CStr(d)
            End If
            TheRoll += d
        Next

        ' set the button text to the die roll values
        buttonMe.Text = CStr(TheRoll)
        ' RollTraitKey must be the trait's CollectionKey, so AdjustLayout can later show this
        ' total on the matching button.
        Dim mRoll As New GMConsoleRoll
        mRoll.RollTrait = myTrait.DisplayName
        mRoll.RollTraitKey = myTrait.CollectionKey
        mRoll.RollTotal = CStr(TheRoll)
        mRoll.RollDieValues = r
        MyConsoleBlockData.ApplyRoll(mRoll)

        ' notify the owning form to update itself accordingly with the results
        RaiseEvent RollMade(Me)
        ' This is raised for the rolled trait even though the list selection is not changed here.
        RaiseEvent ItemSelected(myTrait, Me)
    End Sub

    Private Sub lstBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstBox.DrawItem
        ' where are we in this whole thing
        If e.Index < 0 Then
            Exit Sub
        End If

        If MyChar Is Nothing Then
            Exit Sub
        End If

        ' we need a string to hold the text we are going to draw
        Dim s As String
        Dim myTrait As GCATrait

        ' this holds the item that we are drawing for
        Dim myIndex As Integer
        Dim thisLineHeight As Integer = 0
        Dim itemLeft As Integer = 0
        Dim textWidth As Integer = 0
        Dim PTop As Integer = 0
        Dim PWidth As Integer = 0
        Dim PHeight As Integer = 0

        ' need to set this to something for the redim to work
        Dim myStrings() As String

        ' bounds check is everything squared away?
        myIndex = e.Index
        myTrait = DirectCast(lstBox.Items(myIndex), GCATrait)

        ' get the item boundaries we are working with
        itemLeft = e.Bounds.Left
        PTop = e.Bounds.Top
        PWidth = e.Bounds.Width
        PHeight = e.Bounds.Height

        ' validate our boundary values
        s = ""
        textWidth = 0

        Dim Size As Drawing.SizeF
        Dim ColNumber As Integer = 0
        Dim colCount As Integer
        Dim ColX As Integer
        Dim ColWidth As Integer
        Dim totalTextWidth As Integer = 0

        ' we need a regular format
        Dim nearFormat As New StringFormat
        Dim farFormat As New StringFormat

        ' UBound starts the count at 0
        colCount = UBound(ColLefts)

        Dim aGraphic As Bitmap = Nothing

        ' LeftRight Alignment
        nearFormat.Alignment = StringAlignment.Near
        nearFormat.LineAlignment = StringAlignment.Center
        nearFormat.FormatFlags = StringFormatFlags.NoWrap

        farFormat.Alignment = StringAlignment.Near
        farFormat.LineAlignment = StringAlignment.Center
        farFormat.FormatFlags = StringFormatFlags.NoWrap

        ' Draw the background of the ListBox Control for each item.
        Dim g As Graphics = e.Graphics
        e.DrawBackground()

        ' get the best colors to use here
        Dim myForeBrush As Drawing.Brush = New Drawing.SolidBrush(MyColorProfile.TraitForeColor)
        Dim myBackBrush As Brush = New SolidBrush(MyColorProfile.TraitBackColor)
        Dim myBorderPen As Pen = New Pen(MyColorProfile.TraitBorderColor)
        Dim myLocation As Point = New Point(0, PTop)
        Dim mySize As New SizeF(PWidth, PHeight)

        ' now lets see if we are supposed to shade alternating lines
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            ' selected item colors
            myForeBrush.Dispose()
            myBackBrush.Dispose()
            myBorderPen.Dispose()
            myForeBrush = New Drawing.SolidBrush(MyColorProfile.SelectedTraitForeColor)
            myBackBrush = New SolidBrush(MyColorProfile.SelectedTraitBackColor)
            myBorderPen = New Pen(MyColorProfile.SelectedTraitBorderColor)
        ElseIf ShadeAltLines AndAlso ((e.Index / 2) <> (e.Index \ 2)) Then
            myForeBrush.Dispose()
            myBackBrush.Dispose()
            myBorderPen.Dispose()
            myForeBrush = New Drawing.SolidBrush(MyColorProfile.AltTraitForeColor)
            myBackBrush = New SolidBrush(MyColorProfile.AltTraitBackColor)
            myBorderPen = New Pen(MyColorProfile.AltTraitBorderColor)
        End If

        ' draw the background rectangle with a border
        g.FillRectangle(myBackBrush, New RectangleF(myLocation, mySize))
        ' Subtracting the pen width keeps the right and bottom border lines inside e.Bounds;
        ' otherwise they would be drawn over the next row.
        g.DrawRectangle(myBorderPen, myLocation.X, myLocation.Y, mySize.Width - myBorderPen.Width, mySize.Height - myBorderPen.Width)

        ' Index 0 is left unused so that myStrings lines up with the 1-based ColLefts/ColWidths.
        ReDim myStrings(colCount)

        Select Case colCount
            Case 1
                myStrings(1) = myTrait.DisplayName
            Case 2
                myStrings(1) = myTrait.DisplayName
                myStrings(2) = myTrait.DisplayScore
            Case Else
                myStrings(1) = myTrait.DisplayName
                myStrings(2) = myTrait.DisplayScore
                myStrings(3) = myTrait.RelativeLevel
        End Select

        ' for each column we have
        For ColNumber = 1 To colCount
            ' set the alignment based on where we are
            Select Case ColNumber
                Case 1
                    nearFormat.Alignment = StringAlignment.Near
                    farFormat.Alignment = StringAlignment.Near

                Case Else
                    nearFormat.Alignment = StringAlignment.Far
                    farFormat.Alignment = StringAlignment.Far
            End Select

            ' get the actual similar variables for this column
            s = myStrings(ColNumber)
            ColX = ColLefts(ColNumber)
            ColWidth = ColWidths(ColNumber)

            ' indent the first column text if this is indentable
            If ColNumber = 1 Then
                If myTrait.TagItem("indentme") <> "" Then
                    ' The 16 px indent shifts the text start but does not narrow the column width.
                    ColX += 16
                End If
            End If

            ' now we need to move the left edge of the rect to the start of the 
            ' actual column location and we need to shrink the width to the width
            ' of the column
            myLocation = New Point(ColX, PTop)
            mySize = New SizeF(ColWidth, PHeight)

            Size = g.MeasureString(s, sender.Font)
            ' Too-wide text is clipped to the column width minus the ellipsis width, and "..." is
            ' drawn just after it. For example, a 100 px column with a 12 px ellipsis leaves 88 px
            ' for the text.
            If Size.Width > ColWidth Then
                ' shorten it
                Size = g.MeasureString(s, sender.Font, ColWidth - ellipsisWidth, nearFormat) ' me = X is the ... width
                mySize = New SizeF(Size.Width, PHeight)

                ' add an ellipsis
                g.DrawString("...", sender.Font, myForeBrush, New RectangleF(New Point(ColX + mySize.Width, PTop), New SizeF(ellipsisWidth, PHeight)), farFormat)
            End If

            ' draw the text in the column
            g.DrawString(s, sender.Font, myForeBrush, New RectangleF(myLocation, mySize), nearFormat)
        Next

        ' OK we are finished drawing
        e.DrawFocusRectangle()
        myForeBrush.Dispose()
        myBackBrush.Dispose()
        myBorderPen.Dispose()
        nearFormat.Dispose()
        farFormat.Dispose()
    End Sub

#End Region

#Region "Methods"
    Private Sub AdjustLayout()
        ' set our preferred size and basically organize the form
        Dim PanelHeight As Integer
        Dim tmpString As String
        Dim tmpType As Integer
        Dim tmpThingy As GCATrait
        Dim hdrHeight As Integer
        Dim lstHeight As Integer
        Dim colMinWidth As Integer

        ' what is max text width?
        Dim MaxLineWidth As Integer = 300
        ' The minimum button height scales with the font. 8.25 pt gives 20 px; 12 pt gives
        ' CInt(29.09) = 29 px.
        MinButtonHeight = CInt(20 * Font.Size / 8.25)

        ' get the height of a single line of text
        Dim myGraphics As Graphics = lstBox.CreateGraphics
        Dim Size As Drawing.SizeF = myGraphics.MeasureString("variables", lstBox.Font, MaxLineWidth, StringFormat.GenericDefault)

        ' List rows and roll buttons share LineHeight, so each button stays level with its row.
        LineHeight = CInt(Int(Size.Height) + 1)
        If LineHeight < MinButtonHeight Then
            LineHeight = MinButtonHeight
        End If

        Size = myGraphics.MeasureString("...", lstBox.Font)
        ellipsisWidth = CInt(Int(Size.Width) + 1)

        ' colMinWidth is the width given to each score or level column. It is the width of a short
        ' sample string, not of the actual values.
        Size = myGraphics.MeasureString("WW+M", lstBox.Font, MaxLineWidth, StringFormat.GenericDefault)
        colMinWidth = CInt(Size.Width)

        myGraphics.Dispose()

        ' set the border width around the list
        pnlSurface.Padding = New System.Windows.Forms.Padding(MyBorderWidth)

        ' Adjust the header's locations and color
        If Not MyColorProfile Is Nothing Then
            lblHeader.BackColor = MyColorProfile.TitleBackColor
            lblHeader.ForeColor = MyColorProfile.TitleForeColor
            pnlSurface.BackColor = MyColorProfile.BorderColor
        End If

        If MyTitle <> "" Then
            lblHeader.Text = MyTitle
        Else
            ' Until we get around to a real title, just put the trait types in the header
            If MyListTypes Is Nothing Then
                lblHeader.Text = "Trait List"
            Else
                Dim displayText As String = ""
                Dim tmpTextElement As String = ""
                For Each tmpType In MyListTypes
                    ' Types with an empty long name are skipped, and the rest are joined with "/".
                    tmpTextElement = ReturnLongListName(tmpType)
                    If tmpTextElement <> "" Then
                        If displayText = "" Then
                            displayText = tmpTextElement
                        Else
                            displayText = displayText & "/" & tmpTextElement
                        End If
                    End If
                Next tmpType

                lblHeader.Text = displayText
            End If
        End If

        ' headers and rolls
        hdrHeight = lstBox.Bounds.Height - lstBox.ClientSize.Height
        ' The list is sized to show every item, so it never needs to scroll.
        lstHeight = lstBox.Items.Count * LineHeight
        PanelHeight = hdrHeight + lstHeight + lstBox.Top + lstBox.Margin.Vertical + pnlSurface.Padding.Bottom

        ' finish off the margin
        pnlSurface.ClientSize = New System.Drawing.Size(pnlSurface.ClientSize.Width, PanelHeight)

        ' resize the form
        DesiredSize = New System.Drawing.Size(pnlSurface.Size.Width, pnlSurface.Size.Height + MyExtraBottomPadding)
        ' A real size change raises SizeChanged, which runs AdjustLayout again. The second pass
        ' computes the same size, so it stops there.
        Me.ClientSize = DesiredSize

        ' set the widths/lefts/aligns of the columns
        MaxLineWidth = lstBox.ClientSize.Width - 3

        ' set the line height of this listbox;
        lstBox.ItemHeight = LineHeight

        ' The last matching type in MyListTypes decides the column count. For example, {9, 1} ends
        ' with 2 columns, not 3, and a list with none of 1, 9 or 10 keeps a single name column.
        If MyListTypes IsNot Nothing Then
            numCols = 1
            For Each tmpType In MyListTypes
                Select Case tmpType
                    Case 1
                        numCols = 2
                    Case 9
                        numCols = 3
                    Case 10
                        numCols = 3
                End Select
            Next tmpType

            ' reset the col data
            ReDim ColLefts(0 To numCols)
            ReDim ColWidths(0 To numCols)
            ColLefts(0) = 0
            ColWidths(0) = 0

            ' Score columns are packed against the right edge and the name takes the rest. For
            ' example, with MaxLineWidth 140 and colMinWidth 30: column 3 is at 110 (width 30),
            ' column 2 is at 80 (width 30), and column 1 is at 0 (width 80).
            If numCols = 3 Then
                ColLefts(3) = MaxLineWidth - colMinWidth
                ColWidths(3) = colMinWidth

                ColLefts(2) = ColLefts(3) - colMinWidth
                ColWidths(2) = colMinWidth

                ColLefts(1) = ColLefts(0) + ColWidths(0)
                ColWidths(1) = ColLefts(2) - ColLefts(1)

            ElseIf numCols = 2 Then
                ColLefts(2) = MaxLineWidth - colMinWidth
                ColWidths(2) = colMinWidth

                ColLefts(1) = ColLefts(0) + ColWidths(0)
                ColWidths(1) = ColLefts(2) - ColLefts(1)

            Else
                ColLefts(1) = ColLefts(0) + ColWidths(0)
                ColWidths(1) = MaxLineWidth - ColLefts(1)
            End If
        End If

        ' fill the list box with data
        lstBox.Items.Clear()
        lstBox.BeginUpdate()
        If MyTraits IsNot Nothing Then
            For Each tmpThingy In MyTraits
                ' don't add the thingy if it doesn't have a GMS form property
                ' wont show up!! this is specifically for GMS Trait and equipment
                ' console use
                If tmpThingy.TagItem("gms") <> "" Then
                    lstBox.Items.Add(tmpThingy)
                End If
            Next
        End If
        lstBox.EndUpdate()

        ' get the buttons in order while we are here
        Dim myButtton As Button

        pnlButtons.SuspendLayout()
        ' pnlButtons holds only the roll buttons created in BuildForm.
        For Each myButtton In pnlButtons.Controls
            myButtton.Height = LineHeight
        Next
        pnlButtons.ResumeLayout()

        ' put the results of any previous rolls into the buttons
        ' using our current data
        If Not MyButtons Is Nothing Then
            ' reset the buttons
            Dim anObj As Object
            Dim aRoll As GMConsoleRoll
            For Each anObj In MyButtons
                Dim bitMe As Button = DirectCast(anObj, Button)
                ' Every button first goes back to the die image. Then stored rolls restore totals,
                ' so a trait without a stored roll shows the die.
                bitMe.Text = ""
                Dim oldImage As Image = bitMe.Image
                Using dieImage As Bitmap = My.Resources.alpha_16_die_one
                    bitMe.Image = New Bitmap(dieImage)
                End Using
                If oldImage IsNot Nothing Then oldImage.Dispose()
            Next

            ' MyButtons exists only after BuildForm, which needs MyChar. ConsoleBlockData may have
            ' been cleared since then, so MyConsoleBlockData is checked here.
            If MyConsoleBlockData IsNot Nothing AndAlso MyConsoleBlockData.Rolls.Count > 0 Then
                ' Several rolls for one trait key overwrite each other in order, so the last one
                ' in Rolls is shown. Rolls whose key has no button are skipped.
                For Each anObj In MyConsoleBlockData.Rolls
                    aRoll = DirectCast(anObj, GMConsoleRoll)

                    ' if the button exists, then change it, otherwise fuhgeddabout it
                    If MyButtons.Contains(aRoll.RollTraitKey) Then
                        ' get the button
                        Dim bitMe As Button = DirectCast(MyButtons(aRoll.RollTraitKey), Button)

                        ' make the button show the roll results
                        If bitMe.Image IsNot Nothing Then bitMe.Image.Dispose()
                        bitMe.Image = Nothing
                        bitMe.Text = aRoll.RollTotal
                    End If
                Next anObj
            End If
        End If
    End Sub

    Private Sub BuildForm()
        ' add a button for each data item
        If MyChar Is Nothing Then
            Exit Sub
        End If

        ' Create and Fill the Collections
        MyTraits = New Collection
        MyButtons = New Collection

        pnlButtons.SuspendLayout()
        ' Old buttons are removed here because a fresh button is created for each listed trait
        ' below.
        Dim oldIndex As Integer
        For oldIndex = pnlButtons.Controls.Count - 1 To 0 Step -1
            Dim oldButton As Button = DirectCast(pnlButtons.Controls(oldIndex), Button)
            RemoveHandler oldButton.Click, AddressOf RollButton_Click
            If oldButton.Image IsNot Nothing Then oldButton.Image.Dispose()
            oldButton.Dispose()
        Next
        pnlButtons.Controls.Clear()

        Dim doWeAlternateColors As Boolean = False

        ' build a collection from the data provided
        ' they may want to build just a skill list
        ' or a skill and spell list, or just the spell list, whatever
        ' the list is build in the tab's online data()
        If MyListTypes IsNot Nothing Then
            Dim anInteger As Integer
            Dim aTrait As GCATrait
            For Each anInteger In MyListTypes
                ' List types outside 1..12 are ignored.
                If anInteger >= 1 AndAlso anInteger <= 12 Then
                    For Each aTrait In MyChar.ItemsByType(anInteger)
                        If aTrait.TagItem("gms") = "" Then
                            ' only items that have a gms tag are shown here
                            Continue For
                        End If
                        ' CollectionKey must be unique across all listed types. Adding a duplicate
                        ' key to a Collection throws, and this call is outside the Try.
                        MyTraits.Add(aTrait, aTrait.CollectionKey)
                        doWeAlternateColors = Not (doWeAlternateColors)

                        ' create the button for this trait as it is being added
                        ' to the TraitList structure
                        Dim thisButton As New Button

                        thisButton.FlatStyle = FlatStyle.Flat
                        thisButton.FlatAppearance.BorderSize = 0   ' this means no border
                        thisButton.TextAlign = ContentAlignment.MiddleCenter
                        thisButton.Height = LineHeight
                        thisButton.Image = New Bitmap(My.Resources.alpha_16_die_one)
                        thisButton.BackColor = SystemColors.Control
                        thisButton.ForeColor = SystemColors.ControlText

                        ' MyButtons is keyed by the same CollectionKey as MyTraits and
                        ' GMConsoleRoll.RollTraitKey. AdjustLayout relies on this to put earlier
                        ' totals back on the right button.
                        Try
                            pnlButtons.Controls.Add(thisButton)
                            MyButtons.Add(thisButton, aTrait.CollectionKey)
                        Catch ex As Exception
                            Notify("PartyConsoleTraitList: Exception: " & ex.Message, Priority.High)
                        End Try

                        ' set the location of this button to the top
                        thisButton.Dock = DockStyle.Top

                        ' lastly bring the button to the front
                        thisButton.BringToFront()

                        ' initialize some of the button's properties
                        thisButton.Tag = aTrait

                        ' give it a click event
                        AddHandler thisButton.Click, AddressOf RollButton_Click
                    Next
                End If
            Next anInteger
        End If
        pnlButtons.ResumeLayout()
    End Sub

    ''' <summary>
    ''' This only refreshes the layout, rows and roll totals. Traits added to the character need
    ''' Rebuild.
    ''' </summary>
    Public Sub UpdateYourDirtyItems()
        AdjustLayout()
    End Sub

    Public Sub Rebuild()
        ' BuildForm must run first, because AdjustLayout fills the list from MyTraits and restores
        ' totals into MyButtons.
        BuildForm()
        AdjustLayout()
    End Sub

#End Region

End Class
