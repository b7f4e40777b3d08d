Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Schema


''' <summary>
''' A named collection of FileTree roots, keyed by each tree's CollectionKey. Lookups by name
''' lower-case the name first, so a tree is found only when its CollectionKey equals its lower-cased
''' name. Enumerating yields KeyValuePair entries.
''' </summary>
Public Class TreeFarm : Implements System.Collections.IEnumerable
    '
    ' TreeFarm Class
    '
    ' Public MyFileTrees As Dictionary(Of String, FileTree)
    '
    ' ----------------------------------------------------------------
#Region " Properties, Constructors and Destructors "
    ' ----------------------------------------------------------------


    Public Const XMLBlockTag As String = "treefarm"

    Public Property MyFileTrees() As Dictionary(Of String, FileTree)

#End Region ' Properties, Constructors and Destructors

    ' ----------------------------------------------------------------
#Region " New Functions and Methods "
    ' ----------------------------------------------------------------

    Public Sub New()
        ClearData()
    End Sub
    Public Sub ClearData()
        ' A new dictionary replaces the old one, so a caller still holding the previous
        ' MyFileTrees keeps its contents.
        MyFileTrees = New Dictionary(Of String, FileTree)
    End Sub

#End Region ' New Functions and Methods

    ' ----------------------------------------------------------------
#Region " Trees and File Functions and Methods "
    ' ----------------------------------------------------------------

    Public Function Count() As Integer
        Return MyFileTrees.Count
    End Function
    Public Function Tree(NameOfTree As String) As FileTree
        ' Nothing is returned for an unknown name. A Nothing name throws on ToLower.
        If MyFileTrees.ContainsKey(NameOfTree.ToLower) Then
            Return MyFileTrees(NameOfTree.ToLower)
        End If
        Return Nothing
    End Function
    Public Function HasTree(NameOfTree As String) As Boolean
        If MyFileTrees.ContainsKey(NameOfTree.ToLower) Then
            Return True
        End If
        Return False
    End Function
    Public Function Contains(NameOfTree As String) As Boolean
        '  This is just an alias for "HasTree"
        Return HasTree(NameOfTree)
    End Function
    Public Function NewTree(NameOfTree As String) As FileTree
        ' An existing tree is returned as it is, and the casing of the given name does not replace
        ' its Name.
        If MyFileTrees.ContainsKey(NameOfTree.ToLower) Then
            Return MyFileTrees(NameOfTree.ToLower)
        Else


            Dim NewlyCreatedTree As New FileTree()
            NewlyCreatedTree.Name = NameOfTree
            MyFileTrees.Add(NewlyCreatedTree.CollectionKey, NewlyCreatedTree)

            Return NewlyCreatedTree
        End If
    End Function
    Public Function AddTree(curF As FileTree) As Boolean
        ' A duplicate key returns False and keeps the tree already stored.
        If MyFileTrees.ContainsKey(curF.CollectionKey) Then
            Return False
        End If
        MyFileTrees.Add(curF.CollectionKey, curF)
        Return True
    End Function
    Public Function DeleteTree(NameOfTree As String) As Boolean
        '  This function returns True if the tree is gone. 
        '  It returns false, if an error occures or if the tree is not found. So you
        ' don't know why it failed by reading this.
        '
        If MyFileTrees.ContainsKey(NameOfTree.ToLower) Then
            MyFileTrees.Remove(NameOfTree.ToLower)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Index is 1-based: 1 gives the first key and Count the last, while 0 or anything above Count
    ''' gives Nothing. The order is the dictionary's enumeration order, which is not guaranteed
    ''' after removals. The result is the key, not FileTree.Name.
    ''' </summary>
    Public Function TreeName(Index As Integer) As String
        If (Index < 1) Then
            Return Nothing
        End If
        If (Index > MyFileTrees.Count) Then
            Return Nothing
        End If
        Return MyFileTrees.Keys(Index - 1)
    End Function
    Public Function GetSubFolder(Path As String) As FileTree
        '
        '   Read the path from left to right.
        '   Use the first portion to grab the branch.
        '   Then trim that part off and ask it for the next one.
        '
        Dim NameOfBranch As String, Pos As Integer = InStr(Path, "\"), NameSizeToLeft As Integer

        ' For example, "Tools\Bin\Lib" gives branch "Tools" and asks it for "Bin\Lib". A path with
        ' no backslash returns Nothing, even when it names a top-level tree.
        If (Pos > 0) Then
            NameSizeToLeft = Pos - 1
            NameOfBranch = Left(Path, NameSizeToLeft)
            Path = Mid(Path, Pos + 1)
        Else
            Return Nothing
        End If

        If MyFileTrees.ContainsKey(NameOfBranch.ToLower) Then
            Dim Branch As FileTree = MyFileTrees(NameOfBranch.ToLower)
            Return Branch.GetSubFolder(Path)
        End If
        Return Nothing
    End Function
    Public Function GetAllFolderPaths(Optional IncludeEmptyFolders As Boolean = False, Optional SkipMe As Boolean = False) As Collection
        '
        '   This function returns all the files plus "themselfs" for the full 
        '   path
        '   string list.
        '
        Dim AllFol As New Collection, FolName As String
        For Each Branch As KeyValuePair(Of String, FileTree) In MyFileTrees
            ' Results are appended branch by branch, in dictionary order, into a new 1-based
            ' Collection.
            Dim BranchFol As Collection = Branch.Value.GetAllFolderPaths(IncludeEmptyFolders, SkipMe)
            For Each FolName In BranchFol
                AllFol.Add(FolName)
            Next
        Next
        Return AllFol
    End Function

    Public Function GetFlaggedFiles(Optional InvertAndGiveMeNotFlagged As Boolean = False) As Collection
        Dim AllFiles As New Collection, F As FileTree
        For Each Branch As KeyValuePair(Of String, FileTree) In MyFileTrees
            Dim BranchFiles As Collection = Branch.Value.GetFlaggedFiles(InvertAndGiveMeNotFlagged)
            ' Each item a branch returns must be a FileTree, or the loop throws.
            For Each F In BranchFiles
                AllFiles.Add(F)
            Next
        Next
        Return AllFiles
    End Function
    Public Function GetActionList(Optional ZipIt As Boolean = False) As Collection
        Dim AllFiles As New Collection, A As ActionItem
        For Each Branch As KeyValuePair(Of String, FileTree) In MyFileTrees
            Dim BranchFiles As Collection = Branch.Value.GetActionList(ZipIt)
            ' Each item a branch returns must be an ActionItem, or the loop throws.
            For Each A In BranchFiles
                AllFiles.Add(A)
            Next
        Next
        Return AllFiles
    End Function
    Public Sub IterateBranches(Optional Indent As Integer = 0)
        For Each Branch As KeyValuePair(Of String, FileTree) In MyFileTrees
            Branch.Value.IterateBranches(2)
        Next
    End Sub
    ' ----------------------------------------------------------------
#End Region ' Trees and File Functions and Methods

    ' ----------------------------------------------------------------
#Region " XML Functions and Methods "
    ' ----------------------------------------------------------------

    Public Sub XMLWrite(Writer As XmlWriter)
        '  This gets called by the file or by the actual files
        Writer.WriteStartElement(XMLBlockTag)

        For Each Branch As KeyValuePair(Of String, FileTree) In MyFileTrees
            Branch.Value.XMLWrite(Writer)
        Next


        Writer.WriteEndElement() '  XML Block
    End Sub
    Public Function XMLRead(reader As XmlReader, Optional exitTag As String = "") As Boolean

        ' Declare local variables to use within the XmlReader.
        Dim Element As String = ""
        ' An empty exitTag means this block's own treefarm tag. A caller can pass another closing
        ' tag name to stop at instead.
        If exitTag = "" Then exitTag = XMLBlockTag
        While reader.Read()
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    ' The node is an element.
                    ' Content located within each Element node is stored within XmlReader.Value.
                    ' Storing this data in a temporary string avoids having XmlReader.Value overwritten by new ReadString calls.
                    Dim n As String = reader.Name
                    If n = "filetree" Then
                        Dim F As New FileTree
                        ' FileTree.XMLRead is handed the reader while it is positioned on the
                        ' filetree start tag.
                        F.XMLRead(reader, "")
                        ' A duplicate tree is reported and dropped, and reading continues with the
                        ' next element.
                        If Not AddTree(F) Then Notify("Couldn't add tree '" & F.Name & "' to the TreeDictionary. It probably already existed.", Priority.Red, True)
                    Else
                        Element = reader.Name
                    End If
                Case XmlNodeType.Text
                    ' The node is a text node.
                    Dim value As String = reader.Value

                Case XmlNodeType.EndElement
                    ' An EndElement node indicates that the end of a closing tag has been reached.
                    If reader.Name = exitTag Then Exit While
            End Select
        End While
        Return True
    End Function
    ' ----------------------------------------------------------------
#End Region ' XML Functions and Methods

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerating the farm yields KeyValuePair(Of String, FileTree), not FileTree.
        Return MyFileTrees.GetEnumerator
    End Function
End Class
