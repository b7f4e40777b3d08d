''' <summary>
''' Shows one caught message as a stacked caption, wrapping body text and a dismiss check box, each
''' in its own panel. Assigning Message copies the caption and text into the labels and calls
''' AdjustLayout, which also runs on every size-change event. AdjustLayout caps label width at
''' pnlInfo's width and then resizes the control to fit the body plus the check box strip. Six color
''' fields can be set one by one or all at once through BackgroundColor and ForegroundColor, and are
''' pushed to the child controls during layout and paint. Checking the box raises DismissMessage
''' with the current message, while unchecking raises nothing.
''' </summary>
Public Class BoxMessageCatcherMessage

    ''' <summary>
    ''' Written only by AdjustLayout and kept as the last computed size of the control.
    ''' </summary>
    Dim maxWidth As Integer = 0
    Dim maxHeight As Integer = 0

    Public Event DismissMessage(ByVal MessageItem As GCA5Engine.Message)

    ''' <summary>
    ''' Per-part colors that stay at these defaults until a property or
    ''' BackgroundColor/ForegroundColor overrides them.
    ''' </summary>
    Dim _CaptionBackColor As Color = Color.Black
    Dim _CaptionForeColor As Color = Color.White
    Dim _MessageBackColor As Color = Color.ForestGreen
    Dim _MessageForeColor As Color = Color.Goldenrod
    Dim _CheckBoxBackColor As Color = Color.Black
    Dim _CheckBoxForeColor As Color = Color.Crimson

    Property CaptionBackColor() As System.Drawing.Color
        Get
            Return _CaptionBackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _CaptionBackColor = value
        End Set
    End Property

    Property CaptionForeColor() As System.Drawing.Color
        Get
            Return _CaptionForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _CaptionForeColor = value
        End Set
    End Property

    Property MessageBackColor() As System.Drawing.Color
        Get
            Return _MessageBackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _MessageBackColor = value
        End Set
    End Property

    Property MessageForeColor() As System.Drawing.Color
        Get
            Return _MessageForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _MessageForeColor = value
        End Set
    End Property

    Property CheckBoxBackColor() As System.Drawing.Color
        Get
            Return _CheckBoxBackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _CheckBoxBackColor = value
        End Set
    End Property

    Property CheckBoxForeColor() As System.Drawing.Color
        Get
            Return _CheckBoxForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _CheckBoxForeColor = value
        End Set
    End Property

    Dim MyBackColor As Color = Color.Black
    Dim MyForeColor As Color = Color.White

    Property BackgroundColor() As Color
        Get
            Return MyBackColor
        End Get
        Set(ByVal value As Color)
            ' Overwrites all three back colors, so set this first and any single-part override
            ' afterwards. Nothing is repainted here; the new colors reach the child controls on
            ' the next AdjustLayout or Paint.
            MyBackColor = value
            CaptionBackColor = value
            MessageBackColor = value
            CheckBoxBackColor = value
        End Set
    End Property

    Property ForegroundColor() As Color
        Get
            Return MyForeColor
        End Get
        Set(ByVal value As Color)
            MyForeColor = value
            CaptionForeColor = value
            MessageForeColor = value
            CheckBoxForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty Message so the getter and DismissMessage have an instance before any
    ''' assignment.
    ''' </summary>
    Dim MyMessage As New GCA5Engine.Message

    Property Message() As GCA5Engine.Message
        Get
            Return MyMessage
        End Get
        Set(ByVal value As GCA5Engine.Message)
            ' The labels are filled before AdjustLayout so that the measured label height reflects
            ' the new text.
            MyMessage = value
            lblCaption.Text = MyMessage.Caption
            lblMessage.Text = MyMessage.Text
            AdjustLayout()
        End Set
    End Property

#Region "Sizing Events"
    ''' <summary>
    ''' ClientSizeChanged, Resize and SizeChanged all relayout, and AdjustLayout sets Me.Size
    ''' itself, so one outside resize can pass through here more than once.
    ''' </summary>
    Private Sub usrMessageCatcherMessage_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ClientSizeChanged
        AdjustLayout()
    End Sub

    Private Sub usrMessageCatcherMessage_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout

    End Sub

    Private Sub usrMessageCatcherMessage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Me.BackColor is set only here, not in AdjustLayout.
        Me.BackColor = MessageBackColor
        pnlCaption.BackColor = CaptionBackColor
        lblCaption.ForeColor = CaptionForeColor
        pnlInfo.BackColor = MessageBackColor
        lblMessage.ForeColor = MessageForeColor
        pnlCheckbox.BackColor = CheckBoxBackColor
        chkDismiss.ForeColor = CheckBoxForeColor
    End Sub

    Private Sub usrMessageCatcherMessage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        AdjustLayout()
    End Sub

    Private Sub usrMessageCatcherMessage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        AdjustLayout()
    End Sub
#End Region

#Region "Adjust Layout"
    Sub AdjustLayout()
        Me.SuspendLayout()


        pnlCaption.BackColor = CaptionBackColor
        lblCaption.ForeColor = CaptionForeColor
        pnlInfo.BackColor = MessageBackColor
        lblMessage.ForeColor = MessageForeColor
        pnlCheckbox.BackColor = CheckBoxBackColor
        chkDismiss.ForeColor = CheckBoxForeColor

        ' A MaximumSize height of 0 means no height limit, so an auto-sized label wraps at this
        ' width and grows downward.
        maxWidth = pnlInfo.Width

        lblCaption.MaximumSize = New System.Drawing.Size(maxWidth, 0)
        lblMessage.MaximumSize = New System.Drawing.Size(maxWidth, 0)

        lblMessage.Location = New System.Drawing.Point(0, pnlCaption.Height + 1)

        ' Example: with a caption panel 20 high, the body starts at 21. With a body 40 high and a
        ' check box panel 24 high, the height is 21 + 40 + 24 + 6 = 91.
        maxHeight = lblMessage.Top + lblMessage.Height + pnlCheckbox.Height + 6

        pnlInfo.Height = maxHeight

        Me.Size = New System.Drawing.Size(maxWidth, maxHeight)

        Me.ResumeLayout()
    End Sub
#End Region

    Private Sub chkDismiss_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDismiss.CheckedChanged
        If chkDismiss.Checked = True Then
            RaiseEvent DismissMessage(MyMessage)
        End If
    End Sub
End Class
