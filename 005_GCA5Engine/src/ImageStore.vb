''' <summary>
''' A store for <see cref="ImageReference">ImageReference</see> objects.
''' </summary>
''' <remarks>Really, a keyed collection of ImageReference objects</remarks>
<Serializable()> Public Class ImageStore
    Implements System.Collections.IEnumerable

    Public Const XMLBlockTag = "imagestore"
    ''' <summary>
    ''' The VB Collection is 1-based and keyed by ImageReference.CollectionKey.
    ''' </summary>
    Private pItems As Collection
    Private pError As Integer

    ''' <summary>
    ''' Error Code for last transaction
    ''' </summary>
    ''' <value>An Integer error code.</value>
    ''' <remarks>0=No Error, 1=Duplicate key, 5=No such key, 9=Invalid index.</remarks>
    ReadOnly Property ErrorCode() As Integer
        Get
            Return pError
        End Get
    End Property

    Public Function Contains(ByVal Key As String) As Boolean
        Return pItems.Contains(Key)
    End Function

    ''' <summary>
    ''' Add keeps the existing item when the key is already present; VB error 457 is the
    ''' duplicate-key error, recorded here as code 1.
    ''' </summary>
    Public Sub Add(ByVal newItem As ImageReference)
        pError = 0
        Try
            pItems.Add(newItem, newItem.CollectionKey)
        Catch ex As Exception
            If Err.Number = 457 Then
                pError = 1         ' duplicate keyentry used
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Quantity of Image References stored.
    ''' </summary>
    ''' <returns>Integer quantity held.</returns>
    ''' <remarks></remarks>
    Public Function Count() As Integer
        Dim II As Integer

        II = pItems.Count
        Return II
    End Function

    Public Sub Clear()
        pItems.Clear()
        pError = 0
    End Sub

    ''' <summary>
    ''' Keyed accessor to individual <see cref="ImageReference">ImageReference</see> objects.
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value>The <see cref="ImageReference">ImageReference</see> being interrogated</value>
    ''' <remarks>Sets Error Code internally.  Gets ImageReference if found...  Otherwise, returns <i>Nothing</i></remarks>
    Default Public ReadOnly Property Item(ByVal Index As String) As ImageReference
        Get
            ' Each lookup resets ErrorCode, so read it right after the call it belongs to.
            pError = 0
            If pItems.Contains(Index) = True Then
                Return CType(pItems.Item(Index), ImageReference)
            Else
                pError = 5
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Numeric accessor to individual <see cref="ImageReference">ImageReference</see> objects.
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value>The <see cref="ImageReference">ImageReference</see> being interrogated</value>
    ''' <remarks>Sets Error Code internally</remarks>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As ImageReference
        Get
            pError = 0
            ' Valid positions run from 1 to Count.
            If Index > pItems.Count Or Index < 1 Then
                pError = 9
                Return Nothing
            Else
                Return CType(pItems.Item(Index), ImageReference)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Removal of <see cref="ImageReference">ImageReference</see> objects by <c>Key</c>.
    ''' </summary>
    ''' <remarks>
    ''' Key name for the <see cref="ImageReference">ImageReference</see> is the <b>lower-case</b> 
    ''' <see cref="ImageReference.CollectionKey">CollectionKey</see>.
    ''' 
    ''' Sets Error Code internally. Performs removal if possible, otherwise sets the error code.
    ''' </remarks>
    Public Sub Remove(ByVal Index As String)
        pError = 0
        If pItems.Contains(Index) Then
            pItems.Remove(Index)
        Else
            pError = 5
        End If
    End Sub

    ''' <summary>
    '''     Numeric removal of <see cref="ImageReference">ImageReference</see> objects.
    ''' </summary>
    ''' <remarks>Set Error Code internally.  Performs removal if possible, otherwise sets the error code.</remarks>
    Public Sub Remove(ByVal Index As Integer)
        pError = 0
        If Index > pItems.Count Or Index < 1 Then
            pError = 9
        Else
            pItems.Remove(Index)
        End If
    End Sub

    ''' <summary>
    ''' Creates an empty <see cref="ImageStore">ImageStore</see>.
    ''' </summary>
    ''' <remarks>Typically, <see cref="ImageStore">ImageStores</see> are used only in the 
    ''' <b>imageincludes</b> section of other XML file formats.  Stores image data for persistence of the
    ''' image references in the data space of embedded/imported PNG files.</remarks>
    Public Sub New()
        pItems = New Collection
    End Sub

    ''' <summary>
    ''' The target is emptied first. Items are copied in order through ImageReference.CopyTo, so
    ''' bitmaps are shared between the two stores.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As ImageStore)
        Dim cCount As Integer
        Dim s As ImageReference
        Dim II As Integer

        Target.Clear()
        cCount = pItems.Count()
        For II = 1 To cCount
            s = New ImageReference
            Me(II).CopyTo(s)
            Target.Add(s)
        Next
    End Sub
    ''' <summary>
    ''' Enumerator interface support for ImageStore class allowing "for each" syntax for access
    ''' to each ImageReference in the store.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Yields the ImageReference objects in insertion order.
        Return pItems.GetEnumerator
    End Function

    ''' <summary>
    ''' The reader must be on the store's start element so the count attribute can be read. A
    ''' non-numeric count throws on conversion.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As Xml.XmlReader, Optional ByVal BlockTag As String = XMLBlockTag) As Boolean
        Dim mCurrentElement As String
        Dim mText As String
        Dim mNewImage As ImageReference
        Dim mValue As String
        Dim mCount As Integer

        Clear()

        mValue = ""
        mCount = 0
        mValue = Reader.GetAttribute("count")
        mCount = CType(mValue, Integer)
        ' With a count of 0, nothing inside is read and the reader stays on the start element.
        ' Otherwise the count is not checked against the items actually found.
        If mCount = 0 Then Return True

        Reader.MoveToElement()
        mCurrentElement = ""
        mText = ""

        Do While Reader.Read
            Select Case Reader.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case Reader.Name
                        Case ImageReference.XMLBlockTag
                            mNewImage = New ImageReference
                            mNewImage.XMLRead(Reader)
                            ' A duplicate key found while reading keeps the first reference and
                            ' drops the later one.
                            Add(mNewImage)
                        Case Else
                            mCurrentElement = Reader.Name
                    End Select
                Case Xml.XmlNodeType.Text
                    mText = Reader.Value
                Case Xml.XmlNodeType.EndElement
                    ' BlockTag must match the one used by XMLWrite, so a store can be saved under
                    ' another element name.
                    If Reader.Name = BlockTag Then Exit Do
            End Select
        Loop
        Return True
    End Function

    Sub XMLWrite(ByVal Writer As Xml.XmlWriter, Optional ByVal BlockTag As String = XMLBlockTag, Optional ByVal DoNotWriteBitmapImage As Boolean = False)
        Writer.WriteStartElement(BlockTag)
        ' XMLRead uses this count to skip empty stores.
        Writer.WriteAttributeString("count", Me.pItems.Count.ToString)
        For Each II As ImageReference In pItems
            II.XMLWrite(Writer, DoNotWriteBitmapImage)
        Next
        Writer.WriteEndElement()
    End Sub

End Class
