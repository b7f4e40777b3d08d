''' <summary>
''' A FlowLayoutPanel that keeps its scroll position when a child control gets the focus, instead
''' of jumping to bring that child into view.
''' </summary>
Public Class JumplessFlowLayoutPanel
    Inherits FlowLayoutPanel

    Protected Overrides Function ScrollToControl(ByVal activeControl As Control) As Point
        Return Me.DisplayRectangle.Location
    End Function
End Class
