' Models a package's contents as a tree of folder and file nodes, where file nodes hold local
' source paths and folder names make up the destination path. Children sit in two case-folded
' keyed collections per node, and ParentObject links let PathToMe rebuild a node's destination
' folder path from the root. AddFolder, AddFile, AddBranch, CopyFrom and XMLRead grow the tree,
' and the file-add paths also record whether the source file exists and where it goes. Recursive
' queries flatten the tree into folder paths, flagged files or ActionItem lists. XMLWrite and
' XMLRead round-trip the structure as nested filetree, folder and file elements.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml

Public Class FileTree
	''' <summary>
	''' Root element name written by XMLWrite, and the end tag XMLRead stops at when no exitTag is
	''' given.
	''' </summary>
	Public Const XMLBlockTag As String = "filetree"

	Public Property Name As String = ""
	Public Property IsFolder As Boolean = True
    ''' <summary>
    ''' Both collections are keyed by each child's CollectionKey, so names differing only in case
    ''' cannot coexist at one level.
    ''' </summary>
    Public Property Folders As Microsoft.VisualBasic.Collection
    Public Property Files As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Read by GetFlaggedFiles to select or exclude files.
    ''' </summary>
    Public Property Flagged As Boolean = False
    ''' <summary>
    ''' Nothing marks the root; XMLWrite uses this, not IsFolder, to decide whether to write the
    ''' filetree block.
    ''' </summary>
    Public Property ParentObject As FileTree = Nothing
    Public Property Tag As Object = Nothing
    ''' <summary>
    ''' Set only by AddFile and AddBranch from a FileExists check on Name, so for file nodes Name is
    ''' treated as a local path.
    ''' </summary>
    Public Property SourceExists As Boolean = False
    Public Property DestinationExists As Boolean = False
    ''' <summary>
    ''' For files, the parent folder's PathToMe at the time of adding, e.g. "pkg\bin\", with
    ''' ProjectFile "a.dll.zip".
    ''' </summary>
    Public Property ProjectPath As String = ""
    Public Property ProjectFile As String = ""

    Public Sub New()
    	ClearData()
    End Sub

    Public Sub New(ByVal ItemName As String)
    	ClearData()
    	Name = ItemName
    End Sub

    ''' <summary>
    ''' Resets ParentObject too, so calling it on a linked node unlinks it; the old child
    ''' collections are replaced, not emptied.
    ''' </summary>
    Public Sub ClearData()
        Folders = New Microsoft.VisualBasic.Collection
        Files = New Microsoft.VisualBasic.Collection

        Name = ""
        Flagged = False
        IsFolder = True
        ParentObject = Nothing
        Tag = Nothing
        SourceExists = False
        DestinationExists = False
        ProjectFile = ""
        ProjectPath = ""
    End Sub

    ''' <summary>
    ''' Builds a deep copy by creating new nodes, so the two trees share no child objects; Tag,
    ''' ProjectPath, ProjectFile and DestinationExists are not copied.
    ''' </summary>
    Public Sub CopyFrom(ByVal Source As FileTree)
        Dim sourceChild As FileTree
        Dim item As FileTree

        ' ParentObject is kept across ClearData, so a copy linked to its parent beforehand gets
        ' file paths through the full parent chain.
        ' SourceExists is not copied; AddBranch checks the file again.
        Dim keptParent As FileTree = ParentObject
        ClearData()
        ParentObject = keptParent

        Name = Source.Name
        IsFolder = Source.IsFolder
        Flagged = Source.Flagged

        ' Each new child gets its parent before its own CopyFrom runs, so its kept parent and the
        ' paths AddBranch computes for its files are correct at every depth.
        For Each item In Source.Folders
            sourceChild = New FileTree
            sourceChild.ParentObject = Me
            sourceChild.CopyFrom(item)
            AddBranch(sourceChild)
        Next

        For Each item In Source.Files
            sourceChild = New FileTree
            sourceChild.ParentObject = Me
            sourceChild.CopyFrom(item)
            AddBranch(sourceChild)
        Next
    End Sub

    ''' <summary>
    ''' Key used for both Folders and Files lookups; it changes whenever Name changes, which is why
    ''' renames remove and re-add.
    ''' </summary>
    Public Function CollectionKey() As String
        Return Name.ToLower
    End Function

    Public Function HasFiles() As Boolean
        If Files.Count > 0 Then Return True
        Return False
    End Function

    Public Function HasFolders() As Boolean
        If Folders.Count > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Only direct files are checked, not subfolders; a node with no files gives False.
    ''' </summary>
    Public Function HasMissingSourceFiles() As Boolean
        If Files.Count > 0 Then
            For Each child As FileTree In Files
                If Not child.SourceExists Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' For a file "C:\src\a.dll" under root "pkg" and folder "bin" this gives "pkg\bin\a.dll.zip";
    ''' a folder gives just its own path "pkg\bin\".
    ''' </summary>
    Public Function DestinationZip() As String
        DestinationZip = PathToMe()

        If IsFolder Then Exit Function
        DestinationZip &= FileShortNameZip()
    End Function

    Public Function DestinationFile() As String
        DestinationFile = PathToMe()

        If IsFolder Then Exit Function
        DestinationFile &= FileShortName()
    End Function

    Public Function FileShortNameZip() As String
        Return FileShortName() & ".zip"
    End Function

    ''' <summary>
    ''' "C:\src\a.dll" gives "a.dll"; a name with no path separator is returned whole.
    ''' </summary>
    Public Function FileShortName() As String
        FileShortName = ""

        Dim pos As Integer = InStrRev(Name, Path.DirectorySeparatorChar)

        If pos > 0 Then
            FileShortName = Mid(Name, pos + 1)
        Else
            FileShortName = Name
        End If
    End Function

    ''' <summary>
    ''' Keeps the trailing separator: "C:\src\a.dll" gives "C:\src\", and a bare name gives "".
    ''' </summary>
    Public Function FilePath() As String
        FilePath = ""
        Dim pos As Integer = InStrRev(Name, "\")
        If pos > 0 Then
            FilePath = Left(Name, pos)
        Else
            FilePath = ""
        End If
    End Function

    ''' <summary>
    ''' Renames this folder in place within its parent while keeping its position; files, the root
    ''' and blank or colliding names return False.
    ''' </summary>
    Public Function Rename(ByVal NewName As String) As Boolean
        Dim child As FileTree
        Dim exists As Boolean = False

        Rename = False

        If Not IsFolder Then Exit Function
        If ParentObject Is Nothing Then Exit Function
        NewName = NewName.Trim
        If NewName = "" Then Exit Function
        ' A name that matches a sibling in any case is refused, including this folder's own
        ' current name.
        If ParentObject.Folders.Contains(NewName.ToLower) Then Exit Function

        If ParentObject.Folders.Contains(CollectionKey) Then
            Dim i, iMax As Integer
            iMax = ParentObject.Folders.Count
            ' Finds the 1-based position of this folder so it can be reinserted before the same
            ' neighbour.
            For i = 1 To iMax
                child = ParentObject.Folders(i)
                If child.CollectionKey = CollectionKey Then
                    exists = True
                    Exit For
                End If
            Next

            If exists Then
                ParentObject.Folders.Remove(CollectionKey)
                Name = NewName
                ' After removal the count drops by one: with keys a, b, c, renaming c (i=3) leaves
                ' count 2, so it is appended; renaming a (i=1) inserts before position 1.
                If i > ParentObject.Folders.Count Then
                    ParentObject.Folders.Add(Me, CollectionKey)
                Else
                    ParentObject.Folders.Add(Me, CollectionKey, i)
                End If
                Rename = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Same remove-and-reinsert rename as Rename, but applied to a child of this node; NewName is
    ''' not trimmed here.
    ''' </summary>
    Public Function RenameFolder(ByVal ExistingFolder As FileTree, ByVal NewName As String) As Boolean
        Dim child As FileTree
        Dim exists As Boolean = False

        RenameFolder = False

        If Folders.Contains(NewName.ToLower) Then Exit Function

        If Folders.Contains(ExistingFolder.CollectionKey) Then
            Dim i, iMax As Integer
            iMax = Folders.Count
            For i = 1 To iMax
                child = Folders(i)
                If child.CollectionKey = ExistingFolder.CollectionKey Then
                    exists = True
                    Exit For
                End If
            Next

            If exists Then
                Folders.Remove(ExistingFolder.CollectionKey)
                ExistingFolder.Name = NewName
                If i > Folders.Count Then
                    Folders.Add(ExistingFolder, ExistingFolder.CollectionKey)
                Else
                    Folders.Add(ExistingFolder, ExistingFolder.CollectionKey, i)
                End If
                RenameFolder = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Attaches an already built node, used by CopyFrom and XMLRead; NewBranch's ParentObject is
    ''' expected to be set by the caller.
    ''' </summary>
    Public Function AddBranch(ByVal NewBranch As FileTree) As Boolean
        If NewBranch.IsFolder Then
            If Folders.Contains(NewBranch.CollectionKey) Then
                Notify("Can't add new folder '" & NewBranch.Name & "' because we already have one.", Priority.None, True)
                AddBranch = False
                Exit Function
            End If

            Folders.Add(NewBranch, NewBranch.CollectionKey)
        Else
            ' Checked before the duplicate test, so a rejected duplicate still has SourceExists
            ' updated.
            If My.Computer.FileSystem.FileExists(NewBranch.Name) Then NewBranch.SourceExists = True

            If Files.Contains(NewBranch.CollectionKey) Then
                AddBranch = False
                Exit Function
            End If

            Files.Add(NewBranch, NewBranch.CollectionKey)

            ' ProjectPath is taken now, so moving or renaming ancestors later leaves it stale.
            NewBranch.ProjectFile = NewBranch.FileShortName() & ".zip"
            NewBranch.ProjectPath = PathToMe()
        End If

        AddBranch = True
    End Function

    ''' <summary>
    ''' Returns the existing folder on a name clash instead of failing, so repeated calls with the
    ''' same name are idempotent.
    ''' </summary>
    Public Function AddFolder(ByVal FolderName As String) As FileTree
        Dim NewObject As FileTree

        NewObject = New FileTree
        NewObject.Name = FolderName
        NewObject.ParentObject = Me
        NewObject.IsFolder = True

        If Folders.Contains(NewObject.CollectionKey) Then
            Return Folders(NewObject.CollectionKey)
        Else
            Folders.Add(NewObject, NewObject.CollectionKey)
            Return NewObject
        End If
    End Function

    ''' <summary>
    ''' Unlike AddFolder, a duplicate name returns Nothing, so callers must check the result.
    ''' </summary>
    Public Function AddFile(ByVal FileName As String) As FileTree
        Dim NewObject As FileTree

        NewObject = New FileTree
        NewObject.Name = FileName
        NewObject.ParentObject = Me
        NewObject.IsFolder = False

        If My.Computer.FileSystem.FileExists(FileName) Then NewObject.SourceExists = True

        If Files.Contains(NewObject.CollectionKey) Then
            Return Nothing
        Else
            Files.Add(NewObject, NewObject.CollectionKey)

            NewObject.ProjectFile = NewObject.FileShortName() & ".zip"
            NewObject.ProjectPath = PathToMe()

            Return NewObject
        End If
    End Function

    ''' <summary>
    ''' Lookup is by the child's current key; the removed node keeps its ParentObject.
    ''' </summary>
    Public Function RemoveFolderItem(ByVal ChildObject As FileTree) As Boolean
        If Folders.Contains(ChildObject.CollectionKey) Then
            Folders.Remove(ChildObject.CollectionKey)
            ChildObject = Nothing
            Return True
        End If

        Return False
    End Function

    Public Function RemoveFileItem(ByVal ChildObject As FileTree) As Boolean
        If Files.Contains(ChildObject.CollectionKey) Then
            Files.Remove(ChildObject.CollectionKey)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Each segment must end with a backslash: "bin\x64\" walks bin then x64, while "bin\x64"
    ''' returns Nothing because the last part "x64" has no separator.
    ''' </summary>
    Public Function GetSubFolder(ByVal Path As String) As FileTree
    	Dim NewFolder As FileTree
    	Dim SegmentName As String

    	Dim i As Integer = InStr(Path, "\")
        If i > 0 Then
            SegmentName = Left(Path, i - 1)
            Path = Mid(Path, i + 1)
        Else
        	Return Nothing
    	End If

		If Folders.Contains(SegmentName) Then
			NewFolder = Folders.Item(SegmentName)

        	If Path = "" Then
        		Return NewFolder
        	Else
        		Return NewFolder.GetSubFolder(Path)
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Recurses to the root and appends each folder's name plus "\"; files add nothing, so a file
    ''' returns its containing folder's path.
    ''' </summary>
    Public Function PathToMe() As String
    	Dim Result As String = ""
    	If ParentObject IsNot Nothing Then Result = ParentObject.PathToMe

    	If IsFolder Then Result &= Name & "\"
    	Return Result
    End Function

    ''' <summary>
    ''' Returns a keyed collection of folder paths from this node down, each key equal to its path;
    ''' without IncludeEmptyFolders a folder is listed only if some descendant holds a file.
    ''' </summary>
    Public Function GetAllFolderPaths(Optional ByVal IncludeEmptyFolders As Boolean = False, Optional ByVal SkipMe As Boolean = False) As Microsoft.VisualBasic.Collection
    	Dim NewCollection As New Microsoft.VisualBasic.Collection
    	Dim ChildCollection As Microsoft.VisualBasic.Collection
    	Dim CollectionKey As String
    	Dim child As FileTree
    	Dim childPath As String

    	If Not SkipMe Then
        	CollectionKey = PathToMe()
        	If IncludeEmptyFolders Then
        		NewCollection.Add(CollectionKey, CollectionKey)
        	ElseIf ThereAreFilesSomewhereInMyTree Then
        		NewCollection.Add(CollectionKey, CollectionKey)
        	End If
        End If

        ' SkipMe is not passed to children, so only the starting node can be left out.
        For Each child In Folders
           	' Descendants are queried with the same IncludeEmptyFolders setting as this level.
           	ChildCollection = child.GetAllFolderPaths(IncludeEmptyFolders)
           	For Each childPath In ChildCollection
           		NewCollection.Add(childPath, childPath)
           	Next
        Next

    	Return NewCollection
	End Function

    ''' <summary>
    ''' Depth-first search that stops at the first node with any direct file.
    ''' </summary>
    Public Function ThereAreFilesSomewhereInMyTree() As Boolean
    	If HasFiles Then Return True

		For Each child In Folders
			If child.ThereAreFilesSomewhereInMyTree Then Return True
		Next

    	Return False
    End Function

    ''' <summary>
    ''' Flattens the subtree with this level's files first, then each folder's results in folder
    ''' order; the result is unkeyed.
    ''' </summary>
    Public Function GetFlaggedFiles(Optional ByVal InvertAndGiveMeNotFlagged As Boolean = False) As Microsoft.VisualBasic.Collection
    	Dim NewCollection As New Microsoft.VisualBasic.Collection
    	Dim ChildCollection As Microsoft.VisualBasic.Collection
        Dim child As FileTree
        Dim newChild As FileTree

        For Each child In Files
           	If InvertAndGiveMeNotFlagged Then
           		If Not child.Flagged Then NewCollection.Add(child)
        	Else
           		If child.Flagged Then NewCollection.Add(child)
           	End If
        Next

        For Each child In Folders
           	ChildCollection = child.GetFlaggedFiles(InvertAndGiveMeNotFlagged)
           	For Each newChild In ChildCollection
           		NewCollection.Add(newChild)
           	Next
        Next

    	Return NewCollection
    End Function

    ''' <summary>
    ''' Produces one ActionItem per file in the subtree, this level first, then subfolders
    ''' recursively.
    ''' </summary>
    Public Function GetActionList(Optional ByVal ZipIt As Boolean = False) As Microsoft.VisualBasic.Collection
    	Dim newAction As ActionItem
    	Dim newCollection As New Microsoft.VisualBasic.Collection
    	Dim ChildCollection As Microsoft.VisualBasic.Collection
        Dim child As FileTree

        For Each child In Files
           	newAction = New ActionItem
           	newAction.Tag = child
           	newAction.LocalFile = child.Name
           	If ZipIt Then
           		newAction.ZipFile = child.DestinationZip()
           		newAction.Zipped = True
           	Else
           		newAction.ZipFile = child.DestinationFile()
           		newAction.Zipped = False
           	End If
           	' GenericFile always holds the unzipped destination, whatever ZipIt chose for ZipFile.
           	newAction.GenericFile = child.DestinationFile()

            ' A hashing failure is reported and the action is still added without LocalHashInfo.
            Try
                newAction.LocalHashInfo = GenerateBinaryFileHash(newAction.LocalFile)
            Catch ex As Exception
                Notify("Unable to GenerateBinaryFileHash(" & newAction.LocalFile & "): " & Err.Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.None, True)
            End Try

           	newCollection.Add(newAction)
        Next

        For Each child In Folders
           	ChildCollection = child.GetActionList(ZipIt)
           	For Each newAction In ChildCollection
           		newCollection.Add(newAction)
           	Next
        Next

    	Return newCollection
    End Function

    ''' <summary>
    ''' Recurses into every subfolder depth-first, adding 2 to Indent per level.
    ''' </summary>
    Public Sub IterateBranches(Optional ByVal Indent As Integer = 0)
		If Indent = 0 Then
        End If

        Dim child As FileTree

        If HasFolders Then
            For Each child In Folders
                child.IterateBranches(Indent + 2)
            Next
        End If

        For Each child In Files
        Next

		If Indent = 0 Then
        End If
    End Sub

    ''' <summary>
    ''' Writes files before folders at every level, each with a name child element; file nodes write
    ''' only their name.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As XmlWriter)
    	Dim child As FileTree

    	If ParentObject Is Nothing Then
    		Writer.WriteStartElement(XMLBlockTag)
    		Writer.WriteElementString("name", Name)
    		If HasFiles Then
		        For Each child In Files
		        	child.XMLWrite(Writer)
		        Next
		    End If
    		If HasFolders Then
		        For Each child In Folders
		        	child.XMLWrite(Writer)
		        Next
	        End If
    		Writer.WriteEndElement()
    	Else
			If IsFolder Then
		 		Writer.WriteStartElement("folder")
		 		Writer.WriteElementString("name", Name)
		 		If HasFiles Then
			        For Each child In Files
			        	child.XMLWrite(Writer)
			        Next
		        End If
		 		If HasFolders Then
			        For Each child In Folders
			        	child.XMLWrite(Writer)
			        Next
	        	End If
	        	Writer.WriteEndElement()
	        Else
		        Writer.WriteStartElement("file")
		 		Writer.WriteElementString("name", Name)
        		Writer.WriteEndElement()
			End If
		End If
    End Sub

    ''' <summary>
    ''' Consumes nodes until the end element matching exitTag, so each nested folder or file call
    ''' leaves the reader just past its own closing tag and the loop here continues with the next
    ''' sibling.
    ''' </summary>
    Public Function XMLRead(ByVal reader As XmlReader, Optional ByVal exitTag As String = "") As Boolean
		Dim lastNode As String = ""

		If exitTag = "" Then exitTag = XMLBlockTag

		While reader.Read()
			Select Case reader.NodeType
            Case XmlNodeType.Element
            	Select Case reader.Name
            	Case "folder"
            			Dim newBranchFolder As New FileTree()
            			newBranchFolder.ParentObject = Me
           				newBranchFolder.IsFolder = True
           				newBranchFolder.XMLRead(reader, "folder")
           				' Added only after its read finishes, since CollectionKey and the file
           				' existence check depend on the name just loaded.
           				AddBranch(newBranchFolder)
            	Case "file"
            			Dim newBranchFile As New FileTree()
            			newBranchFile.ParentObject = Me
           				newBranchFile.IsFolder = False
           				newBranchFile.XMLRead(reader, "file")
           				AddBranch(newBranchFile)
           		Case Else
            	 	' Remembers the latest other element, so the next text node is taken as Name
            	 	' only when it sits inside a name element.
            	 	lastNode = reader.Name
           		End Select
           	Case XmlNodeType.Text
           		Dim nodeValue As String = reader.Value

           		Select Case lastNode
           		Case "name"
           			Name = nodeValue
				End Select
			Case XmlNodeType.EndElement
				' Inner end tags such as name do not end the loop; only the matching exitTag does.
				If reader.Name = exitTag Then
					Exit While
				End If
			End Select
		End While
	    Return True
	End Function

	Public Overrides Function ToString() As String
		Return Name
	End Function
End Class
