''' <summary>
''' Describes one source book: its display name, a short code, an optional URL, and the PDF file
''' with a page offset, plus a second PDF and offset used after LastPage. XMLRead and XMLWrite
''' exchange it as a book element, CopyTo copies the file fields to another instance, and Matches
''' compares two instances field by field. DictionaryKey gives the lowercased code used for lookups
''' by code.
''' </summary>
<System.Serializable()> Public Class BookRef

    Public Sub New()
        'Nothing to do
    End Sub

#Region "Structures and variables"
    ''' <summary>
    ''' Set to True only inside XMLRead, when a url element with text is read.
    ''' </summary>
    Private pURLFromFile As Boolean = False
#End Region

#Region "Properties (Get/Let/Set) and functions"
#Region "File data"
    Public Property Name() As String = ""
    Public Property Code() As String = ""
    Public Property URL() As String = ""
    Public Property PDF() As String = ""
    Public Property Offset() As Integer = 0
    Public Property LastPage() As Integer = 0
    Public Property NextPDF() As String = ""
    Public Property NextOffset() As Integer = 0
#End Region


#End Region 'Properties (Get/Let/Set) and functions

#Region "Buffer data"
    Public ReadOnly Property URLloaded() As Boolean
        Get
            Return pURLFromFile
        End Get
    End Property
#End Region 'Buffer data

#Region "File I/O and copy functions"
    Public Function DictionaryKey() As String
        Return Code.ToLower
    End Function
    ''' <summary>
    ''' Element names are lowercased before matching, but the closing "book" tag is compared as
    ''' written. Numbers go through Val and then CInt, so "12abc" gives 12 and non-numeric text
    ''' gives 0.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean
        Dim LabelName As String = ""
        Dim Value As String
        Dim EleName As String

        While Reader.Read
            Select Case Reader.NodeType

                Case System.Xml.XmlNodeType.Element
                    LabelName = Reader.Name

                Case System.Xml.XmlNodeType.Text
                    Value = Reader.Value
                    EleName = LabelName.ToLower
                    Select Case EleName
                        Case "name"
                            Name = Value
                        Case "code"
                            Code = Value
                        Case "url"
                            URL = Value
                            pURLFromFile = True
                        Case "pdf"
                            PDF = Value
                        Case "offset"
                            Offset = CInt(Val(Value))
                        Case "lastpage"
                            LastPage = CInt(Val(Value))
                        Case "nextpdf"
                            NextPDF = Value
                        Case "nextoffset"
                            NextOffset = CInt(Val(Value))
                    End Select

                Case System.Xml.XmlNodeType.EndElement
                    ' Reading stops here so that the caller's reader continues with whatever
                    ' follows this book.
                    If Reader.Name = "book" Then
                        Exit While
                    End If
            End Select
        End While

        Return True
    End Function

    ''' <summary>
    ''' Empty strings and zero numbers are omitted. Reading into a fresh instance restores them as
    ''' "" and 0, so a write followed by a read reproduces the same values.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        'Sub-element of character. If I call it "book", I may need to treat these differently
        'The data must be written in the order in which it is to be read

        Writer.WriteStartElement("book")
        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("code", Code)
        If URL <> "" Then
            Writer.WriteElementString("url", URL)
        End If
        If PDF <> "" Then
            Writer.WriteElementString("pdf", PDF)
        End If
        If Offset <> 0 Then
            Writer.WriteElementString("offset", CStr(Offset))
        End If
        If LastPage <> 0 Then
            Writer.WriteElementString("lastpage", CStr(LastPage))
        End If
        If NextPDF <> "" Then
            Writer.WriteElementString("nextpdf", NextPDF)
        End If
        If NextOffset <> 0 Then
            Writer.WriteElementString("nextoffset", CStr(NextOffset))
        End If
        'close up
        Writer.WriteEndElement()
    End Sub

    Public Sub CopyTo(ByVal Target As BookRef)

        'Copies this class' values to its target
        Target.Name = Name
        Target.Code = Code
        Target.URL = URL
        Target.PDF = PDF
        Target.Offset = Offset
        Target.LastPage = LastPage
        Target.NextPDF = NextPDF
        Target.NextOffset = NextOffset

    End Sub
#End Region 'File I/O and copy functions

    ''' <summary>
    ''' String fields are compared without regard to case, while the integer fields must be exactly
    ''' equal. For example, codes "B" and "b" match, but offsets 2 and 3 do not.
    ''' </summary>
    Public Function Matches(ByVal Target As BookRef) As Boolean
        'Returns true if Target matches Me

        If Target.Name.ToLower <> Name.ToLower Then Return False
        If Target.Code.ToLower <> Code.ToLower Then Return False
        If Target.URL.ToLower <> URL.ToLower Then Return False
        If Target.PDF.ToLower <> PDF.ToLower Then Return False
        If Target.Offset <> Offset Then Return False
        If Target.LastPage <> LastPage Then Return False
        If Target.NextPDF.ToLower <> NextPDF.ToLower Then Return False
        If Target.NextOffset <> NextOffset Then Return False
        Return True
    End Function
End Class
