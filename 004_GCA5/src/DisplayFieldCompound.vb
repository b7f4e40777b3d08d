''' <summary>
''' A list field that shows its trait (Data) in rows of cells, each cell a value under a column
''' tag. Tags are kept lowercased, as the column widths are keyed. Rows and cells count from 1;
''' AddValue and Row() work on the last row added.
''' </summary>
Public Class DisplayFieldCompound
    Inherits RefField

    Public Property Mode As Integer
    Public Property SingleMode As Boolean
    Public Property ShowSymbols As Boolean
    Public Property TotalSymbolsWidth As Integer

    Private pRows As New List(Of RowData)

    Public Class CellData
        Public Property Value As String = ""
        Public Property Tag As String = ""
        Public Property Left As Integer
        Public Property Width As Integer
        Public Property Height As Integer
    End Class

    Public Class RowData
        Public Property IsHeader As Boolean
        Public Property Height As Integer
        Private pCells As New List(Of CellData)

        Public Sub AddValue(ByVal Value As String, Optional ByVal Tag As String = "")
            pCells.Add(New CellData With {.Value = Value, .Tag = Tag.ToLower})
        End Sub

        Public Function CellCount() As Integer
            Return pCells.Count
        End Function

        Public Function Cell(ByVal Index As Integer) As CellData
            Return pCells(Index - 1)
        End Function
    End Class

    Public Sub ClearRows()
        pRows.Clear()
    End Sub

    Public Sub NewRow()
        pRows.Add(New RowData)
    End Sub

    Public Sub DeleteRow(ByVal Row As RowData)
        pRows.Remove(Row)
    End Sub

    Public Function RowCount() As Integer
        Return pRows.Count
    End Function

    ''' <summary>
    ''' The row at Index, or the last row when Index is 0.
    ''' </summary>
    Public Function Row(Optional ByVal Index As Integer = 0) As RowData
        Return pRows(If(Index = 0, pRows.Count, Index) - 1)
    End Function

    Public Sub AddValue(ByVal Value As String, Optional ByVal Tag As String = "")
        Row().AddValue(Value, Tag)
    End Sub
End Class
