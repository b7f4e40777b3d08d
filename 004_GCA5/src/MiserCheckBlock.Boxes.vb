' The rest of MiserCheckBlock: its defaults (set by the constructor) and the box layout that
' PaintMyBoxes builds before drawing.
Partial Public Class MiserCheckBlock

    ''' <summary>
    ''' Sets every field to the defaults that GetSettingsTags compares against (GroupBy 5;
    ''' TrackUsesBySection, ShowCaption, ShowTextBoxes, ShowTicker on), one section of one use, and
    ''' the named box styles that alternate-box rules refer to.
    ''' </summary>
    Private Sub ResetSettingsToDefaults()
        Dim S As BoxFieldStyle

        Loading = False
        NoRefresh = False
        m_DragBoxes = New Collection
        MyAltBoxes = New Dictionary(Of Integer, BoxFieldStyle)
        MyAltBoxNames = New Collection
        MyAltBoxRules = New Collection
        ReDim MyBoxes(0)
        ReDim MySectionBreaks(0)

        BoxStyles = New Dictionary(Of String, BoxFieldStyle)
        For Each N As String In New String() {"default", "red", "blue", "green", "yellow", "gray", "black", "cross", "crossgray"}
            S = New BoxFieldStyle
            S.Name = N
            S.FillColor = Color.White
            Select Case N
                Case "red" : S.ShadeColor = Color.Red
                Case "blue" : S.ShadeColor = Color.RoyalBlue
                Case "green" : S.ShadeColor = Color.LimeGreen
                Case "yellow" : S.ShadeColor = Color.Gold
                Case "gray" : S.ShadeColor = Color.Gray
                Case "black" : S.ShadeColor = Color.Black
                Case "cross" : S.TickStyle = BoxFieldStyle.TickMarkType.Cross
                Case "crossgray" : S.TickStyle = BoxFieldStyle.TickMarkType.CrossGray
            End Select
            BoxStyles.Add(N, S)
        Next

        DefaultCheckboxesBackColor = Color.Transparent
        DefaultTextBoxesBackColor = Color.Transparent
        DefaultTextBoxesForeColor = SystemColors.ControlText
        DefaultTickerBackColor = Color.Transparent
        DefaultTickerForeColor = SystemColors.GrayText
        DefaultCaptionBackColor = Color.Transparent
        DefaultCaptionForeColor = SystemColors.ControlText
        DefaultSelectionColor = SystemColors.Highlight
        DefaultInsetNumberBackColor = Color.Navy
        DefaultInsetNumberForeColor = Color.White
        DefaultSectionLineColor = Color.Gray

        Me.BackColor = SystemColors.Control
        Me.ForeColor = SystemColors.ControlText
        MyCheckboxesBackColor = DefaultCheckboxesBackColor
        MyTextBoxesBackColor = DefaultTextBoxesBackColor
        MyTextBoxesForeColor = DefaultTextBoxesForeColor
        MyTickerBackColor = DefaultTickerBackColor
        MyTickerForeColor = DefaultTickerForeColor
        MyCaptionBackColor = DefaultCaptionBackColor
        MyCaptionForeColor = DefaultCaptionForeColor
        MySelectionColor = DefaultSelectionColor
        MyInsetNumberBackColor = DefaultInsetNumberBackColor
        MyInsetNumberForeColor = DefaultInsetNumberForeColor
        MySectionLineColor = DefaultSectionLineColor

        MyCaption = ""
        MyAutoSize = False
        MyInvertFillOrder = False
        MyShowTextBoxes = True
        MyShowCheckBoxes = True
        MyShowCaption = True
        MyShowTicker = True
        MyCompactHeader = False
        MyUseLargerBoxes = False
        MyGroupBy = 5
        MyTrackUsesBySection = True
        MyOuterCheckboxDrawingPadding = New Padding(3)
        MyStandardBoxSpacing = 2
        MyGroupBySpacing = 8
        MyBoxSize = New Size(16, 16)
        MyDisplaySections = 1
        MyBoxesPerSection = 1
        ReDim MyUsedBySection(MyDisplaySections)
        MyMax = 1
        MyUsed = 0

        AddHandler Me.SizeChanged, AddressOf CheckBlock_SizeChanged
        RefreshText()
        AdjustDisplay()
    End Sub

    ''' <summary>
    ''' Lays out MyMax boxes in rows no wider than Width: each section starts a new row (with a
    ''' section line between), and a wider gap follows every GroupBy boxes. Marks the used boxes
    ''' (per section, or across the block when uses aren't tracked by section; from the end when
    ''' InvertFillOrder), the boxes in the drag list with their drag numbers, and the alternate box
    ''' styles, which are keyed by the box number within its section.
    ''' </summary>
    Private Sub CreateMyBoxes(ByVal Width As Integer)
        Dim I, J, S As Integer
        Dim X, Y, RowBottom As Integer
        Dim Used, Count As Integer
        Dim OldHeight As Integer = MyDesiredCheckBoxesHeight
        Dim Pad As Padding = MyOuterCheckboxDrawingPadding

        If MyUseLargerBoxes Then MyBoxSize = New Size(24, 24) Else MyBoxSize = New Size(16, 16)
        RecalcAltBoxes()
        ReDim MyBoxes(MyMax)
        ReDim MyBoxesBySection(MyDisplaySections, MyMax)
        ReDim MySectionBreaks(MyDisplaySections)

        X = Pad.Left
        Y = Pad.Top
        RowBottom = Y + MyBoxSize.Height
        For I = 1 To MyMax
            S = Math.Min((I - 1) \ MyBoxesPerSection + 1, MyDisplaySections)
            J = I - (S - 1) * MyBoxesPerSection
            If J = 1 AndAlso S > 1 Then
                'New section: new row, with the section line in the middle of the gap
                MySectionBreaks(S - 1) = RowBottom + MyGroupBySpacing \ 2
                X = Pad.Left
                Y = RowBottom + MyGroupBySpacing
            ElseIf X + MyBoxSize.Width > Width - Pad.Right AndAlso X > Pad.Left Then
                X = Pad.Left
                Y = RowBottom + MyStandardBoxSpacing
            End If
            RowBottom = Y + MyBoxSize.Height

            MyBoxes(I) = New BoxField
            With MyBoxes(I)
                .Location = New Point(X, Y)
                .Size = MyBoxSize
                .Section = S
                If MyAltBoxes.ContainsKey(J) Then
                    .BoxStyle.CopyFrom(MyAltBoxes(J))
                Else
                    .BoxStyle.CopyFrom(BoxStyles("default"))
                End If
                If MyTrackUsesBySection Then
                    Used = MyUsedBySection(S)
                    Count = MyBoxesPerSection
                    If S = MyDisplaySections Then Count = MyMax - (S - 1) * MyBoxesPerSection
                    .Checked = If(MyInvertFillOrder, J > Count - Used, J <= Used)
                Else
                    .Checked = If(MyInvertFillOrder, I > MyMax - MyUsed, I <= MyUsed)
                End If
                If m_DragBoxes.Contains(I.ToString) Then
                    .DragChecked = True
                    If m_DragForward Then
                        .DragNumber = I - CInt(m_DragBoxes(1)) + 1
                    Else
                        .DragNumber = CInt(m_DragBoxes(m_DragBoxes.Count)) - I + 1
                    End If
                End If
            End With
            MyBoxesBySection(S, J) = MyBoxes(I)

            X = X + MyBoxSize.Width + MyStandardBoxSpacing
            If MyGroupBy > 0 AndAlso J Mod MyGroupBy = 0 Then X = X + MyGroupBySpacing - MyStandardBoxSpacing
        Next

        MyDesiredCheckBoxesHeight = RowBottom + Pad.Bottom
        If MyAutoSize AndAlso MyDesiredCheckBoxesHeight <> OldHeight Then GetDesiredHeight()
    End Sub

End Class
