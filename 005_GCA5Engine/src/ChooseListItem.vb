<System.Serializable()> Public Class ChooseListItem
    Public Property DisplayName As String = ""   'What appears in the box
    Public Property Name As String = ""             'the value of the item
    Public Property SourceIndex As Integer = 0      'where this item matched to it's related source value (list)
    Public Property SourceObject As Object = Nothing    'Link to the original object this came from (provides links to all data for the object (not tracked by copy)
    Public Property Selected As Boolean = False  'Whether the thing is 'on' or 'applied' or 'real'
    Public Property Cost As Double = 0     'used to specify the cost of upgrading to the next level (related training points and core points)

    ''' <summary>
    ''' Windows Forms list controls with no DisplayMember show ToString, so the box shows
    ''' DisplayName. An empty DisplayName appears as a blank entry.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return DisplayName

    End Function

End Class
