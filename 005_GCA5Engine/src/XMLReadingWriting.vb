' Reads tag reference entries from XML into TargetTagRefItem and TagRefItem objects. Each XMLRead
' advances the given reader from its current position, remembers the name of the most recent
' element and stores each text node into the property that matches that name, ignoring unknown
' names. Reading stops at an end element named "tag" or when the reader runs out, and the method
' returns True either way. The caller must therefore place the reader inside a tag element, and
' gets it back just past that element's end.
Imports System.Xml

#Region " Targeter Items "

<System.Serializable()> Public Class TargetTagRefItem

    Public Property Name() As String
    Public Property Status() As TargetStatus
    Public Property UsedIn() As String
    Public Property Description() As String

    Public Sub New()
        Name = ""
        Status = TargetStatus.Unknown
        UsedIn = ""
        Description = ""
    End Sub
    Public Overrides Function ToString() As String

        ToString = Name

    End Function
    ''' <summary>
    ''' Example: the text of &lt;status&gt;Virtual&lt;/status&gt; sets Status to Virtual, because
    ''' values are lowercased first; any value other than "actual" or "virtual" gives Unknown.
    ''' </summary>
    Public Function XMLRead(ByVal reader As XmlReader) As Boolean

        Dim ContentTagName As String = ""
        Dim StartTag As String = "tag"

        While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    ' Element names are lowercased before matching below, so <Name> and <name>
                    ' both fill Name.
                    ContentTagName = reader.Name

                Case XmlNodeType.Text
                    Select Case ContentTagName.ToLower
                        Case "name"
                            Name = reader.Value
                        Case "status"
                            Select Case reader.Value.ToLower
                                Case "actual"
                                    Status = TargetStatus.Actual
                                Case "virtual"
                                    Status = TargetStatus.Virtual
                                Case Else
                                    Status = TargetStatus.Unknown
                            End Select
                        Case "usedin"
                            UsedIn = reader.Value
                        Case "def"
                            Description = reader.Value
                        Case Else
                            ' unknowns ignored
                    End Select

                Case XmlNodeType.EndElement
                    ' Closing inner elements such as </name> do not stop the loop; only the end of
                    ' the "tag" element does.
                    If reader.Name = StartTag Then Exit While

                Case Else
                    ' ignore it
            End Select
        End While

        Return True
    End Function

End Class

#End Region

#Region " Tag Reference Item "
<System.Serializable()> Public Class TagRefItem

    Public Property Name() As String
    Public Property Group() As TagGroups
    Public Property Description() As String

    Public Sub New()
        Name = ""
        Group = TagGroups.Unknown
        Description = ""
    End Sub
    Public Overrides Function ToString() As String

        ToString = Name

    End Function
    ''' <summary>
    ''' Group is taken from the text of a "status" element: "calculated", "editable" or "managed" in
    ''' any case, and anything else gives Unknown; unlike TargetTagRefItem, no usedin element is
    ''' read.
    ''' </summary>
    Public Function XMLRead(ByVal reader As XmlReader) As Boolean

        Dim ContentTagName As String = ""
        Dim StartTag As String = "tag"

        While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    ContentTagName = reader.Name

                Case XmlNodeType.Text
                    Select Case ContentTagName.ToLower
                        Case "name"
                            Name = reader.Value
                        Case "status"
                            Select Case reader.Value.ToLower
                                Case "calculated"
                                    Group = TagGroups.Calculated
                                Case "editable"
                                    Group = TagGroups.Editable
                                Case "managed"
                                    Group = TagGroups.Managed
                                Case Else
                                    Group = TagGroups.Unknown
                            End Select
                        Case "def"
                            Description = reader.Value
                        Case Else
                            ' unknowns ignored
                    End Select

                Case XmlNodeType.EndElement
                    If reader.Name = StartTag Then Exit While

                Case Else
                    ' ignore it
            End Select
        End While

        Return True
    End Function
End Class

#End Region
