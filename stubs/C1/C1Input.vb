' Stand-ins for the third-party ComponentOne input and super-tooltip controls (C1.Win.C1Input,
' C1.Win.C1SuperTooltip), which are not available here. Written from GCA5's calls only.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Net
Imports System.Text.RegularExpressions

Namespace C1.Win.C1Input

    Public Enum FormatTypeEnum
        DefaultFormat
    End Enum
    <Flags>
    Public Enum FormatInfoInheritFlags
        None = 0
    End Enum
    <Flags>
    Public Enum DropDownControlButtonFlags
        None = 0
    End Enum

    Public Class FormatInfo
        Public Property Inherit As FormatInfoInheritFlags
        Public Property TrimStart As Boolean
    End Class

    Public Class ValidationErrorEventArgs
        Inherits EventArgs
        Public ReadOnly Property Text As String
        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    ''' <summary>A text box holding a number of DataType: text that does not parse raises ValidationError while validating.</summary>
    Public Class C1NumericEdit
        Inherits TextBox
        Implements ISupportInitialize

        Public Event ValidationError(ByVal sender As Object, ByVal e As ValidationErrorEventArgs)

        Public Property DataType As Type = GetType(Decimal)
        Public ReadOnly Property EditFormat As New FormatInfo
        ' Look settings kept as the designer sets them.
        Public Property FormatType As FormatTypeEnum
        Public Property ImagePadding As Padding
        Public Property VisibleButtons As DropDownControlButtonFlags

        Public Sub New()
            TextAlign = HorizontalAlignment.Right
        End Sub

        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                Return If(TryParse(Text, v), v, Nothing)
            End Get
            Set(ByVal value As Object)
                Text = If(value Is Nothing, "", Convert.ToString(value, CultureInfo.CurrentCulture))
            End Set
        End Property

        Private Function TryParse(ByVal s As String, ByRef v As Object) As Boolean
            Dim d As Decimal
            If Not Decimal.TryParse(s.Trim, NumberStyles.Number, CultureInfo.CurrentCulture, d) Then Return False
            Try
                v = Convert.ChangeType(d, DataType, CultureInfo.CurrentCulture)
                Return True
            Catch ex As OverflowException
                Return False
            End Try
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            Dim nf = CultureInfo.CurrentCulture.NumberFormat
            If Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse nf.NegativeSign.Contains(e.KeyChar) OrElse nf.NumberDecimalSeparator.Contains(e.KeyChar)) Then e.Handled = True
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            Dim v As Object = Nothing
            If Not TryParse(Text, v) Then RaiseEvent ValidationError(Me, New ValidationErrorEventArgs(Text))
            MyBase.OnValidating(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

End Namespace

Namespace C1.Win.C1SuperTooltip

    ''' <summary>A label for HTML-like text: line breaks and paragraphs are kept, other tags dropped.</summary>
    Public Class C1SuperLabel
        Inherits Label

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                ' Unlike the library's label, which renders the HTML with its fonts and
                ' formatting, this stub shows plain text only: br and closing p, div and li tags
                ' become line breaks, every other tag is removed and entities are then decoded, so
                ' "<b>A</b><br>x&amp;y" shows A, a new line, then x&y.
                value = Regex.Replace(If(value, ""), "<\s*(br|/p|/div|/li)\b[^>]*>", vbCrLf, RegexOptions.IgnoreCase)
                MyBase.Text = WebUtility.HtmlDecode(Regex.Replace(value, "<[^>]*>", ""))
            End Set
        End Property
    End Class

End Namespace
