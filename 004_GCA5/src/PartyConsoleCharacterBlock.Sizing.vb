Partial Public Class PartyConsoleCharacterBlock

    ''' <summary>
    ''' Fits the card around its parts: the columns are resized to their blocks, then the card takes
    ''' the widest of the attributes, attacks and column rows and the sum of the heights of the
    ''' header, those rows and the error list. The size reached is kept in MyCurrentSize. The parts
    ''' are counted by what the card shows, not by Visible, which is False while the card is hidden.
    ''' </summary>
    Private Sub AdjustSizing()
        If Building OrElse Scaling OrElse MyConsoleBlockData Is Nothing Then Exit Sub
        ResizeContents()
        Dim NeededWidth As Integer = 0
        Dim ColumnsHeight As Integer = 0
        For Each Column As Control In pnlContent.Controls
            NeededWidth += Column.Width
            Dim BlocksHeight As Integer = Column.Padding.Vertical + (Column.Bounds.Height - Column.ClientSize.Height)
            For Each Block As Control In Column.Controls
                BlocksHeight += Block.Height
            Next
            ColumnsHeight = Math.Max(ColumnsHeight, BlocksHeight)
        Next
        Dim NeededHeight As Integer = pnlHeader.Height + ColumnsHeight
        If MyConsoleBlockData.ShowHorizontalAttributesBlock Then
            NeededWidth = Math.Max(NeededWidth, AttributesBlock.DesiredSize.Width + pnlAttributes.Padding.Horizontal)
            NeededHeight += pnlAttributes.Height
        End If
        If MyConsoleBlockData.ShowAttackModesBlock Then
            NeededWidth = Math.Max(NeededWidth, AttacksBlock.DesiredSize.Width + pnlAttacks.Padding.Horizontal)
            NeededHeight += pnlAttacks.Height
        End If
        If Errors.ErrorsCount > 0 Then NeededHeight += Errors.Height
        MyCurrentSize = New Size(NeededWidth + pnlSurface.Padding.Horizontal, NeededHeight + pnlSurface.Padding.Vertical)
        If Me.ClientSize <> MyCurrentSize Then
            ' The card's own SizeChanged would call back in here.
            Building = True
            Me.ClientSize = MyCurrentSize
            Building = False
        End If
    End Sub

End Class
