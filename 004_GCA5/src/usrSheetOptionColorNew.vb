' Presents one sheet option whose value is a color, using a prompt label and a color picker.
' Assigning SheetOption applies the option's display colors and border style to the control, then
' copies the prompt text and color into the label and picker. Picking a color writes it straight
' back into the held option and raises ValueChanged. Changes to the prompt text, font or control
' size all route to SetHeight.
Imports GCA5Engine

Public Class usrSheetOptionColorNew
    Implements Interfaces.ISheetOptionControl

    Private MyOption As New SheetOption

    Event ValueChanged(ByVal sender As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    Public Property SheetOption() As SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return Me.MyOption
        End Get
        Set(ByVal value As SheetOption)
            ' The held option is replaced by reference, and the display is rebuilt at once so the
            ' control never shows the previous option's prompt or color.
            MyOption = value
            UpdateDisplay()
        End Set
    End Property

    Private Sub usrColorPicker_ColorChanged(ByVal NewColor As System.Drawing.Color) Handles usrColorPicker.ColorChanged
        ' The color is stored in the shared option before the event fires, so a listener reading
        ' sender.SheetOption already sees the new value.
        MyOption.Value = NewColor
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub lblPrompt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrompt.TextChanged
        SetHeight()
    End Sub

    Private Sub usrSheetOptionColor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetHeight()
    End Sub

    Private Sub usrSheetOptionColor_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub usrSheetOptionColor_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionColor_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        SetHeight()
    End Sub

#Region "Functions"
    Private Sub RefreshDisplay()
        lblPrompt.Text = MyOption.UserPrompt
        Try
            ' The picker is only updated when the value really is a Color; any other value leaves
            ' it as it was, and an exception raised during the assignment is discarded.
            If TypeOf MyOption.Value Is Color Then usrColorPicker.Color = MyOption.Value
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateDisplay()
        ' Setting ForeColor raises ForeColorChanged, which copies the color onto the prompt label.
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
        RefreshDisplay()
    End Sub

    Private Sub SetHeight()
    End Sub
#End Region

End Class
