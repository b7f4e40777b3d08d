' Edits one TraitViewportDisplayFieldObject through a checkbox, whose image shows the object's
' Type, and two combo boxes for its column and alignment. Property setters push values into the
' controls through the Set helpers. User edits in the controls write back into the object and
' raise the matching event. The Loading flag is held True while the helpers change the controls,
' so the change handlers ignore those changes and raise no events. The column list must be filled
' before SetColumn can select anything.
Imports GCA5Engine

Public Class usrBuildViewportDisplayFieldObject
    ''' <summary>
    ''' True only while code is changing the controls; the handlers return early while it is set.
    ''' </summary>
    Private Loading As Boolean = False
    Public Event CheckedChanged(ByVal sender As usrBuildViewportDisplayFieldObject)
    Public Event ColumnChanged(ByVal sender As usrBuildViewportDisplayFieldObject)
    Public Event AlignmentChanged(ByVal sender As usrBuildViewportDisplayFieldObject)
    Private myObject As New TraitViewportDisplayFieldObject
    ''' <summary>
    ''' Highest column number offered in cmbColumn; the default of 4 gives the items 0 through 4.
    ''' </summary>
    Private myNumColumns As Integer = 4
    Private myChecked As Boolean = False

    Public WriteOnly Property DefinedColumns() As Integer
        Set(ByVal value As Integer)
            ' Two more than the value given, so 3 defined columns gives myNumColumns 5 and the
            ' items 0 through 5; the rebuilt list has no selection until Column or FieldObject is
            ' set again.
            myNumColumns = value + 2
            SetNumColumns()
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return myChecked
        End Get
        Set(ByVal value As Boolean)
            myChecked = value
            SetChecked()
        End Set
    End Property

    Public Property FieldObject() As TraitViewportDisplayFieldObject
        Get
            Return myObject
        End Get
        Set(ByVal value As TraitViewportDisplayFieldObject)
            ' Replaces the edited object and refreshes the image, column and alignment; the
            ' checked state is kept apart and is left unchanged.
            myObject = value
            SetImage()
            SetColumn()
            SetAlignment()
        End Set
    End Property

    Public Property Type() As FOType
        Get
            Return myObject.Type
        End Get
        Set(ByVal value As FOType)
            myObject.Type = value
            SetImage()
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return myObject.Column
        End Get
        Set(ByVal value As Integer)
            myObject.Column = value
            SetColumn()
        End Set
    End Property

    Public Property Alignment() As FOColumnAlignment
        Get
            Return myObject.Alignment
        End Get
        Set(ByVal value As FOColumnAlignment)
            myObject.Alignment = value
            SetAlignment()
        End Set
    End Property

    Private Sub usrBuildViewportDisplayFieldObject_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        SetSizing()
    End Sub

    Private Sub usrBuildViewportDisplayFieldObject_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetSizing()
    End Sub

    Private Sub cmbColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbColumn.SelectedIndexChanged
        If Loading Then
            Exit Sub
        End If

        ' Each item holds its own index, so the item's value is the column number.
        myObject.Column = CInt(cmbColumn.SelectedItem)
        RaiseEvent ColumnChanged(Me)
    End Sub

    Private Sub cmbAlignment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAlignment.SelectedIndexChanged
        If Loading Then
            Exit Sub
        End If

        ' The selected index is stored as the enum value, the reverse of SetAlignment.
        myObject.Alignment = cmbAlignment.SelectedIndex
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub chkBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBox.CheckedChanged
        If Loading Then
            Exit Sub
        End If

        If chkBox.Checked Then
            myChecked = True
        Else
            myChecked = False
        End If
        SetChecked()
        RaiseEvent CheckedChanged(Me)
    End Sub

    Private Sub SetImage()
        Dim myImage As Bitmap
        Dim myRes As Bitmap
        Select Case myObject.Type
            Case FOType.Delete
                myRes = My.Resources.list_btn_16_delete
            Case FOType.Modify
                myRes = My.Resources.list_btn_16_edit
            Case FOType.Unchanged
                myRes = My.Resources.list_btn_16_minus
            Case Else
                myRes = My.Resources.list_btn_16_plus
        End Select
        ' Draws from a copy of the resource bitmap so the resource can be disposed at once; the
        ' old image is disposed only after the new one is assigned.
        myImage = New Bitmap(myRes)
        myRes.Dispose()
        Dim oldImage As Image = chkBox.Image
        chkBox.Image = myImage
        If oldImage IsNot Nothing Then
            oldImage.Dispose()
        End If
    End Sub

    Private Sub SetColumn()
        ' Before SetNumColumns has run there is no item to select.
        If cmbColumn.Items.Count <= 0 Then
            Exit Sub
        End If

        Loading = True
        ' A column past the list is reset to 1, so column 7 with myNumColumns 5 becomes 1.
        If myObject.Column > myNumColumns Then
            myObject.Column = 1
        End If
        ' The index equals the column number because item i sits at index i.
        cmbColumn.SelectedIndex = myObject.Column
        Loading = False
    End Sub

    Private Sub SetNumColumns()
        Loading = True
        cmbColumn.SuspendLayout()
        cmbColumn.Items.Clear()
        ' The loop is inclusive, so it adds myNumColumns + 1 items, counting 0.
        For i As Integer = 0 To myNumColumns
            cmbColumn.Items.Add(i)
        Next
        cmbColumn.ResumeLayout()
        Loading = False
    End Sub

    Private Sub SetAlignment()
        Loading = True
        ' Values outside the enum's range fall back to InsideBeginningOfColumn; the enum value is
        ' then used as the index, so cmbAlignment's items must follow the enum's order.
        If myObject.Alignment > FOColumnAlignment.OutsideEndOfColumn OrElse myObject.Alignment < FOColumnAlignment.InsideBeginningOfColumn Then
            myObject.Alignment = FOColumnAlignment.InsideBeginningOfColumn
        End If
        cmbAlignment.SelectedIndex = myObject.Alignment
        Loading = False
    End Sub

    Private Sub SetChecked()
        Loading = True
        ' The column and alignment combos are usable only while the field is checked.
        If myChecked Then
            chkBox.Checked = True
            cmbColumn.Enabled = True
            cmbAlignment.Enabled = True
        Else
            chkBox.Checked = False
            cmbColumn.Enabled = False
            cmbAlignment.Enabled = False
        End If
        Loading = False
    End Sub

    Private Sub SetSizing()
        Dim ysz As Integer = 0
        Dim xsz As Integer = 0
        ' The height fits the bottom of the checkbox plus its margin, and the width is kept.
        ysz = chkBox.Bottom + chkBox.Margin.Bottom
        Me.ClientSize = New Size(Me.ClientSize.Width, ysz)
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetNumColumns()
    End Sub
End Class
