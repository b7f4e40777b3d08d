' A user control for one filter row. The tag list comes from whatever SortedTagRefCollection is
' assigned to TagsRefCollection. The comparison list is a fixed set of operators added each time
' the control loads. Turning ShowHeaders off hides the header panel. Layout events and header
' changes both reset the control's height from pnlFilter.
Imports GCA5Engine

Public Class usrFilterLine
    Private MyComparisons As New Collection
    Private pTagRef As SortedTagRefCollection
    Private pShowHeaders As Boolean = True
    Public Property TagsRefCollection() As SortedTagRefCollection
        Get
            Return pTagRef
        End Get
        Set(ByVal value As SortedTagRefCollection)
            ' Assigning a collection refills the tag combo at once.
            pTagRef = value
            FillTags()
        End Set
    End Property
    Public Property ShowHeaders() As Boolean
        Get
            Return pShowHeaders
        End Get
        Set(ByVal value As Boolean)

            ' The layout is recalculated after showing or hiding the header panel.
            pShowHeaders = value


            If pShowHeaders = False Then
                pnlHeaders.Hide()
            Else
                pnlHeaders.Show()
            End If
            AdjustLayout()
        End Set
    End Property

    Private Sub usrFilterLine_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        AdjustLayout()
    End Sub

    Private Sub usrFilterLine_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This is rebuilt on every Load, so the combo always holds these twelve operators in this
        ' order.
        MyComparisons = New Collection
        MyComparisons.Add("=")
        MyComparisons.Add(">")
        MyComparisons.Add("<")
        MyComparisons.Add("<>")
        MyComparisons.Add(">=")
        MyComparisons.Add("<=")
        MyComparisons.Add("is")
        MyComparisons.Add("isnot")
        MyComparisons.Add("includes")
        MyComparisons.Add("excludes")
        MyComparisons.Add("listincludes")
        MyComparisons.Add("listexcludes")
        FillComparisons()
    End Sub
    Private Sub AdjustLayout()
        ' The height ends one pixel below pnlFilter, so anything placed below that panel is
        ' clipped.
        Me.Height = pnlFilter.Bottom + 1
    End Sub
    Private Sub FillComparisons()
        Dim myComp As String
        cmbComparison.BeginUpdate()
        cmbComparison.Items.Clear()
        For Each myComp In MyComparisons
            cmbComparison.Items.Add(myComp)
        Next
        cmbComparison.EndUpdate()
    End Sub

    Private Sub FillTags()
        cmbTag.Items.Clear()
        ' A missing collection leaves the tag combo empty after the Clear above.
        If pTagRef Is Nothing Then
            Exit Sub
        End If
        Dim myTag As New TagRefItem
        cmbTag.BeginUpdate()
        For Each myTag In pTagRef
            cmbTag.Items.Add(myTag)
        Next
        cmbTag.EndUpdate()
    End Sub

End Class
