Imports System.Drawing
Imports System.IO
Imports System.Xml

''' <summary>
''' Detail information about an associated image.  
''' </summary>
''' <remarks>Typically used to point to the banner art for use in a library</remarks>
<Serializable()> Public Class ImageReference
    ''' <summary>
    ''' Element name for one reference; also what ImageStore looks for when reading its items.
    ''' </summary>
    Public Const XMLBlockTag = "imageref"
    Private pExists As Boolean = False          'Whether the file exists
    Private pPurpose As String = ""             'Purpose for the image
    Private pFileName As String = ""            'File name for the image (maybe without path).
    Private pFullyQualifiedFileName As String = ""  'The (resolved) fully qualified path and file name for the image.
    Private pImage As Bitmap                    'Image stored with this class

    Public Property Exists() As Boolean
        Get
            Return pExists
        End Get
        Set(ByVal Value As Boolean)
            pExists = Value
        End Set
    End Property

    ''' <summary>
    '''     Purpose of the image
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Purpose() As String
        Get
            Return pPurpose
        End Get
        Set(ByVal Value As String)
            pPurpose = Value
        End Set
    End Property

    ''' <summary>
    ''' Direct access to the file name stored for the image (possibly without the path).
    ''' </summary>
    ''' <value>The (possibly pathless) file name.</value>
    ''' <remarks>
    ''' Written specifically to handle old Tracker imports which exported library banner art without path information.
    ''' To resolve the filename, use the <see cref="FullyQualifiedFileName"><c>FullyQualifiedFileName</c></see> property.
    ''' In general, you should probably be using that unless you really know that you want <c>FileName</c>
    ''' </remarks>
    Public Property FileName() As String
        Get
            Return pFileName
        End Get
        Set(ByVal Value As String)
            ' Setting the name trims it and re-resolves it, so FullyQualifiedFileName and Exists
            ' change as a side effect.
            pFileName = Trim(Value)
            ValidateFileName()
        End Set
    End Property

    ''' <summary>
    ''' The Fully Qualified File Name of the image that this is pointing to.
    ''' </summary>
    ''' <value>The fully qualified file name</value>
    ''' This property is "ReadOnly" because the ImageReference class attempts to resolve a filename "behind the scenes".
    ''' The set of methods will only resolve filenames in a set order, so it's not "absolutely reliable" to just set it randomly.  
    ''' The recommendation would be to always use the "FileName" property to set the name/path and let this try to resolve it.
    ''' <remarks></remarks>
    ReadOnly Property FullyQualifiedFileName() As String
        Get
            Return pFullyQualifiedFileName
        End Get
    End Property

    ''' <summary>
    ''' Returns the "NoPath" Filename (used when exporting data to TextTracker)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ReadOnly Property NoPathFileName() As String
        Get
            Dim FN As String = ""
            Dim P As String = ""
            ReturnFileNameAndPath(pFullyQualifiedFileName, FN, P)
            Return FN
        End Get
    End Property

    ''' <summary>
    ''' Returns the shortest possible fully-qualified filename for the image that this is pointing to.
    ''' If it IS located in one of the defined data directories (user OR system) strips off the directory.
    ''' </summary>
    ''' <returns>The shortest possible fully-qualified filename using the same filenaming convention.</returns>
    ''' <remarks>
    ''' This method is used to "write short file name" notation when Exporting or Writing out the XML tags.  
    ''' Typically, it writes out a data specific tag for the file name <b>and</b> the entire ShortFileName.
    ''' </remarks>
    Public Function ShortFilename() As String
        Return ReturnFileNameWithShorterPath(DFTypes.fImage,
                                             pFullyQualifiedFileName)
    End Function

    ''' <summary>
    ''' The Image pointed to be <c>FullyQualifiedFileName</c> <i>or</i> the embedded image.
    ''' </summary>
    ''' <value>A bitmap to be used for the image.</value>
    ''' <remarks>
    ''' Typically, image reference images are pointing to things like the banner art for a library but may also include things like the 
    ''' default hit locations image.  We set these up to be referenced (and set) instead of directly using bitmaps or resources directly.  
    ''' This gives them the flexibility of being either defined in the referenced location (<c>FullyQualifiedFileName</c>) as an image or 
    ''' even <i>embedded (imported)</i> into the reference.  
    ''' </remarks>
    Public Property Image() As Bitmap
        Get
            Return pImage
        End Get
        Set(ByVal Value As Bitmap)
            pImage = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower-cased full name, so references to the same file differing only in case collide in an
    ''' ImageStore.
    ''' </summary>
    Public Function CollectionKey() As String
        Return pFullyQualifiedFileName.ToLower
    End Function


    ''' <summary>
    ''' Empty the image reference for reuse
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        pPurpose = ""
        pFileName = ""
        pFullyQualifiedFileName = ""
        pImage = Nothing
        pExists = False
    End Sub

    ''' <summary>
    ''' Empties or 'clears' the pImage object from which this gets it's reference.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearImage()
        pImage = Nothing
    End Sub

    ''' <summary>
    ''' The bitmap object is shared, not copied. SetFilenames skips name resolution, and Exists is
    ''' then overwritten with this object's value.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As ImageReference)
        Target.Purpose = pPurpose
        Target.SetFilenames(pFileName, pFullyQualifiedFileName)
        Target.Image = pImage
        Target.Exists = pExists
    End Sub

    ''' <summary>
    ''' Is the image pointed to by this an <i>embedded</i> image (Pimage not equal to nothing).
    ''' </summary>
    ''' <returns>
    ''' True of the Image object is instantiated.
    ''' </returns>
    ''' <remarks>If FullyQualifiedFileName or any other methods return a value, this is what took precedence.</remarks>
    Public Function IsEmbedded() As Boolean
        If pImage Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' There's probably a better way of doing this, but I will need to report a fully qualified path because of the nature of
    ''' how this is being called, so, I'll hack something together here.
    ''' This method attempts to resolve a pathless filename using two precedence sets... The cascade order is:
    ''' 1. current directory
    ''' 2. defined User data areas (from most recent to least recent and honoring a user defined data search path)
    ''' 3. defined System data area (system directory)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ValidateFileName()
        ' If no lookup below succeeds, the full name stays equal to the given name and Exists
        ' stays False.
        pFullyQualifiedFileName = pFileName
        pExists = False
        Dim mFile As String
        Dim mName As String
        Dim mPath As String

        ' An empty name is never looked up.
        If pFileName = "" Then Exit Sub

        ' 1. Is the file NOW a valid file?
        If FileExists(pFullyQualifiedFileName) Then
            pExists = True
            Exit Sub
        End If

        ' 2. Does a valid file exist in a defined data directory
        '    that matches the given name?  Do the most recent directories work
        '    FIRST and DO NOT attempt to parse them for path information. 
        '    Accept whatever path information was given but start at the most recent and look back.
        mFile = ReturnFileNameWithFullyQualifiedPath(DFTypes.fImage,
                                                     UserOrSysTypes.tUserOnly,
                                                     pFileName)
        If FileExists(mFile) Then
            pFullyQualifiedFileName = mFile
            pExists = True
            Exit Sub
        End If


        ' 3. Does a valid file exist in the system data directory that 
        '       has the given name?
        mFile = ReturnFileNameWithFullyQualifiedPath(DFTypes.fImage,
                                                     UserOrSysTypes.tSysOnly,
                                                     pFileName)
        If FileExists(mFile) Then
            pFullyQualifiedFileName = mFile
            pExists = True
            Exit Sub
        End If

        ' Finally, check the image directory.
        ' It's an alternative imagery storage location.  
        ' So - now we also need to make sure the 'relative' path is included.
        mName = ""
        mPath = ""
        ReturnFileNameAndPath(pFileName, mName, mPath)
        mFile = EngineConfig.UserImageBin & mName
        If FileExists(mFile) Then
            pFullyQualifiedFileName = mFile
            pExists = True
            Exit Sub
        End If

        mFile = EngineConfig.SystemImageBin & mName
        If FileExists(mFile) Then
            pFullyQualifiedFileName = mFile
            pExists = True
            Exit Sub
        End If

    End Sub

    Public Sub LoadImage(ByVal FileToLoad As String)
        FileName = FileToLoad
        LoadImage()
    End Sub

    Public Sub LoadImage()
        Dim DidDefault As Boolean = False
        Dim E As Exception

        'used in cases where we need to load default images for images that are referenced in a Library XML
        'but are accessed as resources.
        pImage = Nothing

        ' Reserved names map to built-in resources before any disk check, compared
        ' case-insensitively. An empty name gives the small body-locations image.
        Select Case pFullyQualifiedFileName.ToLower
            Case "", "default", "default1", "default 1", "image_body_locations_small"
                ' A new Bitmap is built from the resource so each reference holds its own bitmap.
                pImage = New Bitmap(My.Resources.image_body_locations_small)
                DidDefault = True
            Case "default2", "default 2", "image_body_locations", "image_body_locations_large"
                pImage = New Bitmap(My.Resources.image_body_locations)
                DidDefault = True
        End Select

        If DidDefault Then Exit Sub

        If FileExists(FullyQualifiedFileName) Then
            Try
                ' Image.FromFile keeps the file open for as long as the image is in use.
                pImage = Bitmap.FromFile(FullyQualifiedFileName)
            Catch E
                Notify("Gad Image: Unable to load image '" & FullyQualifiedFileName & "'", Priority.Red)
                ' A load failure gives a 645x735 placeholder. Every path through LoadImage
                ' therefore leaves pImage set, so IsEmbedded is True afterwards and XMLWrite will
                ' embed the image.
                pImage = New Bitmap(My.Resources.alpha_48_cross, 645, 735)
            End Try
        Else
            Notify("Bad Image: File '" & FullyQualifiedFileName & "' does not exist.", Priority.Red)
            pImage = New Bitmap(My.Resources.alpha_48_cross, 645, 735)
        End If
    End Sub

    ''' <summary>
    ''' Takes both names as given without resolution; Exists checks only the full name.
    ''' </summary>
    Public Sub SetFilenames(ByVal NewFilename As String, ByVal NewFullyQualified As String)
        pFileName = NewFilename
        pFullyQualifiedFileName = NewFullyQualified
        Exists = FileExists(FullyQualifiedFileName)
    End Sub

    ''' <summary>
    ''' Fields are set directly, so no resolution runs and Exists stays False after Clear. The image
    ''' is taken only from CDATA inside an image element.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As Xml.XmlReader) As Boolean
        Dim mCurrentElement As String = ""
        Dim mText As String

        Clear()
        mText = ""

        Do While Reader.Read
            Select Case Reader.NodeType
                Case Xml.XmlNodeType.Element
                    mCurrentElement = Reader.Name
                Case Xml.XmlNodeType.Text
                    mText = Reader.Value
                    Select Case mCurrentElement
                        Case "filename"
                            pFileName = mText
                        Case "fullfilename"
                            pFullyQualifiedFileName = mText
                        Case "purpose"
                            pPurpose = mText
                    End Select
                Case Xml.XmlNodeType.CDATA
                    Select Case mCurrentElement
                        Case "image"
                            mText = Reader.Value
                            pImage = Base64StringToBitmap(mText)
                    End Select
                Case Xml.XmlNodeType.EndElement
                    If Reader.Name = XMLBlockTag Then Exit Do
            End Select
        Loop
        Return True
    End Function

    ''' <summary>
    ''' This saves the reference as it is.  Specifically, it does <b>not</b> reduce the filename to a shorter referenced
    ''' path.  This is actually important in that it stored the data space just like it found it.
    ''' </summary>
    ''' <param name="Writer"></param>
    ''' <remarks></remarks>
    Public Sub XMLWrite(ByVal Writer As Xml.XmlWriter, _
                Optional ByVal DoNotWriteBitmapImage As Boolean = False)

        Writer.WriteStartElement(ImageReference.XMLBlockTag)
        Writer.WriteElementString("filename", pFileName)
        Writer.WriteElementString("fullfilename", pFullyQualifiedFileName)
        ' Purpose is omitted when empty and reads back as "".
        If pPurpose <> "" Then Writer.WriteElementString("purpose", pPurpose)
        ' Lets a caller write only the names, leaving out the base64 image.
        If DoNotWriteBitmapImage = False Then
            If Not pImage Is Nothing Then
                Writer.WriteStartElement("image")
                Writer.WriteCData(BitmapToBase64String(pImage))
                Writer.WriteEndElement()
            End If
        End If
        Writer.WriteEndElement()    ' Close imageref element
    End Sub

End Class
