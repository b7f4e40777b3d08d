''' <summary>
''' Holds one file entry for a package update: a local path, a generic name, an optional zipped
''' copy, a hash-and-size record for each copy, and per-run status flags. ClearData resets
''' everything and finishes by calling ClearProcessingData, which resets only the run flags, so
''' flags can be cleared between passes while the file identity stays. XMLWrite emits a compact
''' "actionitem" element that includes the zip fields only when Zipped is set, XMLWriteEverything
''' emits every field, and XMLRead fills the object back from either form.
''' </summary>
Public Class ActionItem
    Public Property LocalFile As String = ""

    Public Property ZipFile As String = ""

    Public Property GenericFile As String = ""

    Public Property Tag As Object
    Get
        Return _Tag
    End Get
    Set(ByVal value As Object)
        _Tag = value
    End Set
End Property
Private _Tag as Object = Nothing

    Public Property Zipped As Boolean = False
    Public Property LocalHashInfo As New clsHashAndSize
    Public Property ZipHashInfo As New clsHashAndSize
    Public Property SourcePackage As String = ""
    Public Property FileChecked As Boolean = False
    Public Property UpdateThisItem As Boolean = False
    Public Property HashError As Boolean = False
    Public Property FileNotFound As Boolean = False

    Public Sub ClearData()
        Tag = nothing
        LocalFile = ""
        ZipFile = ""
        GenericFile = ""
        Zipped = False
        ' Fresh instances replace the old ones, so a reference a caller kept to the previous hash
        ' info no longer reflects this item.
        LocalHashInfo = New clsHashAndSize
        ZipHashInfo = New clsHashAndSize
        ClearProcessingData()
    End Sub

    Public Sub ClearProcessingData()
        SourcePackage = ""
        FileChecked = False
        UpdateThisItem = False
        HashError = False
        FileNotFound = False
    End Sub

    Public Sub XMLWrite(Writer As Xml.XmlWriter)
        Writer.WriteStartElement("actionitem")
        ' The compact form has no localfile or zipped element; on reading, LocalFile is filled
        ' from genericfile instead.
        Writer.WriteElementString("genericfile", GenericFile)
        Writer.WriteElementString("localhash", LocalHashInfo.Hash)
        Writer.WriteElementString("localsize", LocalHashInfo.Size)
        If Zipped Then
            Writer.WriteElementString("zipfile", ZipFile)
            Writer.WriteElementString("ziphash", ZipHashInfo.Hash)
            Writer.WriteElementString("zipsize", ZipHashInfo.Size)
        End If
        Writer.WriteEndElement()
    End Sub

    Public Sub XMLWriteEverything(Writer As Xml.XmlWriter)
        Writer.WriteStartElement("actionitem")
        Writer.WriteElementString("localfile", LocalFile)
        Writer.WriteElementString("localhash", LocalHashInfo.Hash)
        Writer.WriteElementString("localsize", LocalHashInfo.Size)
        Writer.WriteElementString("genericfile", GenericFile)
        Writer.WriteElementString("zipped", Zipped.ToString)
        Writer.WriteElementString("zipfile", ZipFile)
        Writer.WriteElementString("ziphash", ZipHashInfo.Hash)
        Writer.WriteElementString("zipsize", ZipHashInfo.Size)
        Writer.WriteEndElement()
    End Sub


    Public Function XMLRead(reader As Xml.XmlReader) As Boolean
        'NOTE: When called, the reader must be positioned on the element name "actionitem"
        Dim elname As String = ""
        Dim endel As String = "actionitem"

        ' Each element name is remembered so that the text node after it lands in the matching
        ' field; unknown names are ignored, and an empty element yields no text node, which leaves
        ' its field unchanged.
        Do While reader.Read
            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element
                    elname = reader.Name

                Case Xml.XmlNodeType.Text
                    Dim value As String = reader.Value
                    Select Case elname
                        Case "localfile"
                            LocalFile = value
                            ' Whichever of localfile and genericfile arrives first also fills the
                            ' other if that one is still empty; the later one then overwrites only
                            ' its own field.
                            If GenericFile = "" Then GenericFile = LocalFile

                        Case "localhash"
                            LocalHashInfo.Hash = value

                        Case "localsize"
                            ' Text "1024" becomes 1024 here; non-numeric text makes CInt throw,
                            ' and the exception leaves this method.
                            LocalHashInfo.Size = CInt(value)

                        Case "genericfile"
                            GenericFile = value
                            If LocalFile = "" Then LocalFile = GenericFile

                        Case "zipped"
                            Zipped = CBool(value)

                        Case "zipfile"
                            ZipFile = value

                        Case "ziphash"
                            ZipHashInfo.Hash = value

                        Case "zipsize"
                            ZipHashInfo.Size = CInt(value)

                    End Select

                Case Xml.XmlNodeType.EndElement
                    ' Only the closing "actionitem" stops the loop; other end elements pass
                    ' through, and without that closing tag reading runs to the end of the stream.
                    If reader.Name = endel Then Exit Do
            End Select
        Loop

        ' The result is True whenever the method returns; failures surface only as exceptions.
        Return True
    End Function

End Class
