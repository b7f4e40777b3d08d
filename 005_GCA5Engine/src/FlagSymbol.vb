Imports System.Drawing
Imports System.Xml

''' <summary>
''' Pairs a name and an image with a tag comparison that CriteriaMet evaluates against a tagged
''' object. Assigning the Criteria text parses it into a TagComparisonContainer, and AppliesTo and
''' CriteriaMet both delegate to that container. XMLWrite and XMLRead round-trip the symbol as a
''' symbol element, with the image stored as a Base64 string in a CDATA section.
''' </summary>
<System.Serializable()> Public Class FlagSymbol

    Public Property Name As String = ""
    Public Property [FileName] As String = ""
    Public Property Image As Drawing.Image = Nothing
    ''' <summary>
    ''' Criteria is held only in this parsed form, and its getter returns the container's ToString
    ''' rather than the text that was assigned.
    ''' </summary>
    Private ComparisonContainer As New TagComparisonContainer
    Public Property Criteria As String
        Set(value As String)
            ComparisonContainer = New TagComparisonContainer(value)
        End Set
        Get
            Return ComparisonContainer.ToString()
        End Get
    End Property

    Public ReadOnly Property AppliesTo As TraitTypes
        Get
            Return ComparisonContainer.ListType
        End Get
    End Property

    Public Function CriteriaMet(ByVal TagOwner As ITaggedObject) As Boolean
        Return ComparisonContainer.ComparisonIsTrue(TagOwner)
    End Function

    Public Sub CopyTo(ByVal Target As FlagSymbol)
        Target.Name = Name
        Target.FileName = [FileName]
        Target.Image = Image
        ' Setting Criteria makes the target build its own parsed container rather than share this
        ' one, while the Image reference is shared.
        Target.Criteria = Criteria
    End Sub


    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        Writer.WriteStartElement("symbol")
        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("filename", [FileName])
        Writer.WriteElementString("criteria", Criteria)
        Writer.WriteStartElement("image")
        Writer.WriteCData(BitmapToBase64String(Image))
        Writer.WriteEndElement()
        Writer.WriteEndElement()
    End Sub

    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim propname As String = ""
        Dim fileline As String
        Dim AppliesTo As String = ""
        Dim tag As String = ""
        Dim comp As String = ""
        Dim valWanted As String = ""
        Dim managed As Boolean = False

        ' Reads until the symbol end tag and leaves the reader there for the caller. propname
        ' holds the last start tag seen, so each text or CDATA value is routed by its nearest
        ' preceding element name, and unknown names are ignored.
        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    propname = Reader.Name
                Case XmlNodeType.Text
                    fileline = Reader.Value
                    Select Case propname
                        Case "name"
                            Me.Name = fileline
                        Case "filename"
                            Me.FileName = fileline
                        Case "criteria"
                            Me.Criteria = fileline
                            managed = True
                        Case "appliesto"
                            AppliesTo = fileline
                        Case "tag"
                            tag = fileline
                        Case "comparison"
                            comp = fileline
                        Case "valuewanted"
                            valWanted = fileline
                    End Select
                Case XmlNodeType.CDATA
                    Select Case propname
                        Case "image"
                            fileline = Reader.Value
                            Image = Base64StringToBitmap(fileline)
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = "symbol" Then Exit Do
            End Select
        Loop
        ' Without a criteria element, four non-blank parts build one: appliesto Advantages, tag
        ' cost, comparison is and valuewanted 5 give "Advantages where cost is {5}". If any part
        ' is blank, Criteria is left unchanged.
        If Not managed AndAlso
            Not AppliesTo.Trim = "" AndAlso
            Not tag.Trim = "" AndAlso
            Not comp.Trim = "" AndAlso
            Not valWanted.Trim = "" Then
            Me.Criteria = AppliesTo & " where " & tag & " " & comp & " {" & valWanted & "}"
        End If
        Return True
    End Function

End Class
