Option Explicit On
Option Strict On

Imports GCA5.EngineEnums

Public Class usrIncDecButtons

    ''' <summary>
    ''' Enumeration to define if the increment or decrement button appears first in the display.
    ''' </summary>
    Public Enum OrderButtons
        DecInc
        IncDec
    End Enum

    'Define a variable for the button order.
    'Define an array to hold the buttons. The array index determins where placed.
    Private pButtonOrder As Integer = OrderButtons.DecInc
    ''' <summary>
    ''' Index 0 ends up as the left button and index 1 as the right; ReorderButtons refills both
    ''' each time.
    ''' </summary>
    Private pButtons(1) As Button


    'declare the events for the Increment and Decrement button events
    Public Event IncrementButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DecrementButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Can be set to Increment first Button or Decrement first. Changes the order or controls on the screen.
    ''' </summary>
    Public Property ButtonDisplayOrder() As OrderButtons
        Get
            Return CType(pButtonOrder, OrderButtons)
        End Get
        Set(ByVal value As OrderButtons)
            pButtonOrder = value
            ReorderButtons()
        End Set
    End Property

    Public Property ButtonIncrementEnabled() As Boolean
        Get
            Return btnIncrement.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnIncrement.Enabled = value
        End Set
    End Property

    Public Property ButtonDecrementEnabled() As Boolean
        Get
            Return btnDecrement.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnDecrement.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Sends the DecrementButtonClick event to the parent object
    ''' </summary>
    Private Sub btnDecrement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecrement.Click
        ' sender is the clicked Button, not this control.
        RaiseEvent DecrementButtonClick(sender, e)
    End Sub

    ''' <summary>
    ''' Sends the IncrementButtonClick event to the parent object
    ''' </summary>
    Private Sub btnIncrement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIncrement.Click
        RaiseEvent IncrementButtonClick(sender, e)
    End Sub


    Private Sub usrIncDecButtons_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ' Runs on every layout pass, so the order holds even if ButtonDisplayOrder is never set.
        ReorderButtons()
    End Sub

    Private Sub ReorderButtons()

        'Order buttons based on the ButtonOrder property setting
        Select Case pButtonOrder
            Case OrderButtons.IncDec
                pButtons(0) = btnIncrement
                pButtons(1) = btnDecrement
            ' Any value other than IncDec, including an out-of-range value cast to OrderButtons,
            ' falls back to decrement first.
            Case Else
                pButtons(0) = btnDecrement
                pButtons(1) = btnIncrement
        End Select

        'send buttons to back in order based on settings
        pButtons(0).SendToBack()
        ' With both buttons docked Right, the control sent to back last docks first and sits
        ' rightmost, so pButtons(1) ends up on the right and pButtons(0) to its left; swapping
        ' these two calls flips the order.
        pButtons(1).SendToBack()
    End Sub

End Class
