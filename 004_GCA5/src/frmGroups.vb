' Shows two sets of groups, character and library, as a two-level collapsible tree in a grid,
' where each group row expands to its member items with a type prefix and name. The caller must
' assign CharacterGroups and LibraryGroups before the form loads, because Load builds the grid
' once from whatever managers are held then; each starts as an empty GroupsManager. Each group or
' item row keeps its object in UserData. A text builder formats the same data into a
' StringBuilder, but the display path calls only the grid builder.
Imports GCA5Engine
Imports System.Text
Imports C1.Win.C1FlexGrid

Public Class frmGroups
    '
    'Something needs to be done to find out if I can find a way to make the developers life a little easier,
    'or if I should just deal with this ugly format
    '
    Private MyLibraryGroups As GroupsManager = New GroupsManager
    ''' <summary>
    ''' Assigning this after the form has loaded does not refresh the grid, since only Load calls
    ''' BuildDisplay.
    ''' </summary>
    Public Property LibraryGroups() As GroupsManager
        Get
            Return MyLibraryGroups
        End Get
        Set(ByVal value As GroupsManager)
            MyLibraryGroups = value
        End Set
    End Property
    Private MyCharacterGroups As GroupsManager = New GroupsManager
    Public Property CharacterGroups() As GroupsManager
        Get
            Return MyCharacterGroups
        End Get
        Set(ByVal value As GroupsManager)
            MyCharacterGroups = value
        End Set
    End Property

    Private Sub frmGroups_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' The state is set to Normal first so that the explicit Location and Size take effect,
        ' making the form cover the main window.
        If frmMain.DisplayConfig.InTabletMode Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        End If
        BuildDisplay()
    End Sub

    Private Sub frmGroups_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Calling this again is safe for the display because the grid builder truncates the old rows
    ''' before adding new ones.
    ''' </summary>
    Private Sub BuildDisplay()
        Dim sb As StringBuilder = New StringBuilder

        '
        'Make sure we always erase the old grid display
        'We either display it or complain
        '
        BuildGroupGridDisplay()
    End Sub

    Private Sub BuildGroupGridDisplay()
        'So set up the display
        flexGrid.Tree.Column = 0
        flexGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf

        ' Drawing is suspended while rows are added one by one and turned back on at the end.
        flexGrid.Redraw = False
        ' Cutting back to the single header row erases any earlier display, so a rebuild never
        ' duplicates rows.
        flexGrid.Rows.Count = 1
        flexGrid.Rows.Fixed = 1
        flexGrid(0, 0) = "Type"
        flexGrid(0, 1) = "Name"

        Dim CurrentGroup As Group
        Dim CurrentGroups As GroupsManager
        Dim MaxElements As Integer
        Dim MaxGroups As Integer
        Dim I As Integer
        Dim CurrGroup As Integer
        Dim tstr As String
        Dim GroupTitle As String = ""
        ' Pass 1 adds the character groups and pass 2 the library groups, each under its own title
        ' node.
        For CurrGroup = 1 To 2
            '
            'We process both Charater and Library groups
            '
            If CurrGroup = 1 Then
                CurrentGroups = MyCharacterGroups
                GroupTitle = String.Format("Character Groups ({0} items)", CurrentGroups.Count())
            Else
                CurrentGroups = MyLibraryGroups
                GroupTitle = String.Format("Library Groups ({0} items)", CurrentGroups.Count())
            End If
            Dim GroupNames As Collection = CurrentGroups.AllGroupNames()
            ' Group names are copied into a sorted collection so groups appear alphabetically; it
            ' is read by 1-based index below.
            Dim sortedNames As SortedStringCollection = New SortedStringCollection()

            For Each tstr In GroupNames
                sortedNames.Add(tstr, tstr)
            Next
            MaxGroups = sortedNames.Count()

            ' Rows are 0-based, so the count before Add is the index of the new row; with only the
            ' header present, Count is 1 and the title lands in row 1.
            Dim CurrentGridRow As Integer = flexGrid.Rows.Count
            flexGrid.Rows.Add()
            flexGrid(CurrentGridRow, 0) = GroupTitle
            flexGrid(CurrentGridRow, 1) = GroupTitle
            ' The same text in both columns lets the title span the row where the grid merges
            ' cells.
            flexGrid.Rows(CurrentGridRow).AllowMerging = True
            flexGrid.Rows(CurrentGridRow).IsNode = True
            flexGrid.Rows(CurrentGridRow).Node.Level = 0
            flexGrid.SetCellStyle(CurrentGridRow, 0, flexGrid.Styles("GrandTotal"))
            For I = 1 To MaxGroups
                tstr = sortedNames(I)
                CurrentGroup = CurrentGroups(tstr)
                CurrentGridRow = flexGrid.Rows.Count
                flexGrid.Rows.Add()
                flexGrid(CurrentGridRow, 0) = String.Format("{0} ({1} items)", CurrentGroup.Name, CurrentGroup.Count())
                flexGrid(CurrentGridRow, 1) = String.Format("{0} ({1} items)", CurrentGroup.Name, CurrentGroup.Count())
                flexGrid.Rows(CurrentGridRow).AllowMerging = True
                flexGrid.Rows(CurrentGridRow).IsNode = True
                flexGrid.Rows(CurrentGridRow).Node.Level = 1
                ' Keeping the Group object on the row lets later code map a grid row back to its
                ' group.
                flexGrid.Rows(CurrentGridRow).UserData = CurrentGroup
                flexGrid.SetCellStyle(CurrentGridRow, 0, flexGrid.Styles("Frozen"))
                MaxElements = CurrentGroup.Count()
                ' An empty group still gets its level-1 node row, just with no item rows beneath
                ' it.
                For J = 1 To MaxElements
                    CurrentGridRow = flexGrid.Rows.Count
                    flexGrid.Rows.Add()
                    flexGrid(CurrentGridRow, 0) = ReturnListPrefix(CurrentGroup.Item(J).ItemType)
                    ' An extension is shown in parentheses, e.g. Name "Sword" with NameExt "Broad"
                    ' gives "Sword (Broad)".
                    If CurrentGroup.Item(J).NameExt <> "" Then
                        flexGrid(CurrentGridRow, 1) = CurrentGroup.Item(J).Name & " (" & CurrentGroup.Item(J).NameExt & ")"
                    Else
                        flexGrid(CurrentGridRow, 1) = CurrentGroup.Item(J).Name
                    End If
                    flexGrid.Rows(CurrentGridRow).UserData = CurrentGroup.Item(J)
                Next
            Next
        Next
        ' Sizing runs after all rows exist so the column fits the longest title or type prefix.
        flexGrid.AutoSizeCol(0)
        flexGrid.Redraw = True
    End Sub

    ''' <summary>
    ''' Writes a title between asterisk lines, then each group's name and its tab-indented items,
    ''' with a blank line after every group; groups follow AllGroupNames order, unsorted, unlike the
    ''' grid.
    ''' </summary>
    Private Sub BuildGroupTextDisplay(Title As String, Groups As GroupsManager, sb As StringBuilder)
        Dim tmpGroup As Group

        Dim tmpGroupNames As Collection = Groups.AllGroupNames()
        sb.Append("************************************************************")
        sb.Append(vbCrLf)
        sb.Append(Title)
        sb.Append(vbCrLf)
        sb.Append("************************************************************")
        sb.Append(vbCrLf)
        For Each GroupElement As String In tmpGroupNames
            tmpGroup = Groups(GroupElement)
            sb.Append(vbTab)
            sb.Append(tmpGroup.Name & " includes:")
            sb.Append(vbCrLf)
            For I As Integer = 1 To tmpGroup.Count()
                sb.Append(vbTab)
                sb.Append(ReturnListPrefix(tmpGroup(I).ItemType))
                sb.Append(vbTab)
                If tmpGroup.Item(I).NameExt <> "" Then
                    sb.Append(tmpGroup.Item(I).Name & " (" & tmpGroup.Item(I).NameExt & ")")
                Else
                    sb.Append(tmpGroup.Item(I).Name)
                End If
                sb.Append(vbCrLf)
            Next
            sb.Append(vbCrLf)
        Next
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Collapses every node at both levels, leaving only the two title rows visible.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnCollapseAll.Click
        For I As Integer = 0 To flexGrid.Rows.Count - 1
            Dim tmpRow As Row = flexGrid.Rows(I)
            If tmpRow.IsNode Then tmpRow.Node.Collapsed = True
        Next
    End Sub

End Class
