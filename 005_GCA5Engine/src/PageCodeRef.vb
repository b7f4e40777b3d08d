''' <summary>
''' Turns a page reference into a book code, a page number and, for known books, a PDF and a page
''' within it.
''' </summary>
<System.Serializable()> Public Class PageCodeRef
    Public Sub New()
        'Nothing yet
    End Sub

#Region "Structures and variables"
#End Region

#Region "Properties (Get/Let/Set) and functions"
    Public Property BookCode() As String = ""
    Public Property PageNum() As Integer = 0
    Public Property PDF() As String = ""
    Public Property PDFPage() As Integer = 0
    Public Property Book() As BookRef

    ''' <summary>
    ''' Without a colon, everything before the first nonzero digit becomes the book code. For
    ''' example, "fov.386" gives code "fov." and page 386. With a single colon and text before the
    ''' digits, that text is added after a colon: "FOV:p.386" gives code "FOV:p." and page 386.
    ''' </summary>
    Public Sub SetBookAndPage(ByVal PageReference As String)

        Dim PageString As String = ""
        Dim BookString As String = ""
        Dim BookNum As Integer = 0

        'Load the BookCode and page
        Dim ColonP As Integer = InStr(PageReference, ":") 'Position of colon in string parameter
        If ColonP > 0 Then
            'It's of style Mplex:FOV:p.386
            PageString = Mid(PageReference, ColonP + 1)
            BookString = Mid(PageReference, 1, ColonP - 1) 'book code
            PageReference = PageString
            ColonP = InStr(PageReference, ":") 'there's a 2nd colon in it, as in Mplex:p.386
            If ColonP > 0 Then
                'Extract the "386" out of the page string
                PageString = Mid(PageReference, ColonP + 1)
                BookString &= ":" & Mid(PageReference, 1, ColonP - 1) 'Grab the "Mplex" out of the book code
            ElseIf Val(Mid(PageReference, 1, 1)) > 0 Then
                'It's just the page number, as in "386"
                PageString = PageReference
            Else
                'Need to find the start of the numbers in string, as in p.386
                Dim pos As Integer
                For pos = 1 To Len(PageReference)
                    If Val(Mid(PageReference, pos, 1)) > 0 Then
                        PageString = Mid(PageReference, pos)
                        BookString &= ":" & Mid(PageReference, 1, pos - 1)
                        Exit For
                    End If
                Next
            End If
        Else
            'It's of style fov.p.386 or fov.386 or p.386 or 386
            Dim pos As Integer
            For pos = 1 To Len(PageReference)
                If Val(Mid(PageReference, pos, 1)) > 0 Then
                    PageString = Mid(PageReference, pos)
                    BookString = Mid(PageReference, 1, pos - 1)
                    Exit For
                End If
            Next
        End If

        ' If the reference has no digit at all, PageNum is 0 and BookCode is empty.
        PageNum = CInt(Val(PageString))
        BookCode = BookString
        ' An unknown book code leaves an empty Book and PDFPage 0.
        Book = New BookRef
        PDF = ""
        PDFPage = 0
        If BookCodes.ContainsKey(BookCode.ToLower) Then
            'Lookup page number and determine appropriate PDF
            Book = BookCodes(BookCode.ToLower)
            'If the last page is set then we check for pages beyond that range
            If PageNum > Book.LastPage AndAlso Book.LastPage > 0 Then
                PDF = Book.NextPDF
                BookNum = Book.NextOffset
            Else
                PDF = Book.PDF
                BookNum = Book.Offset
            End If
            If BookNum <> 0 Then
                PDFPage = PageNum + BookNum
            Else
                PDFPage = PageNum
            End If
        End If

    End Sub

#End Region

End Class 'PageCodeRef
