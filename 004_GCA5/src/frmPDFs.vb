Imports GCA5Engine
''' <summary>
''' The PDF settings of the book codes (Options > PDFs): the folder that holds the PDFs and, for each
''' book, its PDF file and page offsets (one usrBookRef each). The dialog edits copies; on OK,
''' PDFBin and Books hold the edited values and Canceled is False.
''' </summary>
Public Class frmPDFs

    Private MyBooks As Dictionary(Of String, BookRef)

    Public Property Canceled As Boolean = True

    Public Property PDFBin() As String
        Get
            Return txtPDFBin.Text
        End Get
        Set(ByVal value As String)
            txtPDFBin.Text = value
        End Set
    End Property

    ''' <summary>The books by DictionaryKey; set copies them into the dialog, get returns the copies.</summary>
    Public Property Books() As Dictionary(Of String, BookRef)
        Get
            Return MyBooks
        End Get
        Set(ByVal value As Dictionary(Of String, BookRef))
            MyBooks = New Dictionary(Of String, BookRef)
            flowBooks.Controls.Clear()
            For Each kvp As KeyValuePair(Of String, BookRef) In value.OrderBy(Function(k) k.Value.Name)
                Dim b As New BookRef
                kvp.Value.CopyTo(b)
                MyBooks.Add(kvp.Key, b)
                Dim line As New usrBookRef
                line.PDFBin = PDFBin
                line.Book = b
                line.Width = flowBooks.ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 8
                flowBooks.Controls.Add(line)
            Next
        End Set
    End Property

    Private Sub txtPDFBin_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtPDFBin.TextChanged
        For Each line As usrBookRef In flowBooks.Controls
            line.BinChanged(PDFBin)
        Next
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Dim dlg As New FolderBrowserDialog With {.SelectedPath = PDFBin}
        If dlg.ShowDialog(Me) = DialogResult.OK Then PDFBin = dlg.SelectedPath.TrimEnd("\"c) & "\"
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Hide()
    End Sub

    Private Sub LayoutButtons()
        btnCancel.Location = New Point(pnlBottom.ClientSize.Width - btnCancel.Width - 6, 6)
        btnOK.Location = New Point(btnCancel.Left - btnOK.Width - 6, 6)
        btnBrowse.Location = New Point(pnlTop.ClientSize.Width - btnBrowse.Width - 6, 5)
        txtPDFBin.Width = btnBrowse.Left - txtPDFBin.Left - 6
    End Sub

    Private Sub frmPDFs_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        LayoutButtons()
        For Each line As Control In flowBooks.Controls
            line.Width = flowBooks.ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 8
        Next
    End Sub
End Class
