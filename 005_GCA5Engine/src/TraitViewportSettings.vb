''' <summary>
''' Two serializable settings classes for a trait viewport: one places a display field by type,
''' column and alignment, and the other says how traits of one type are grouped. Each has a CopyTo
''' that overwrites every property of an existing instance, and an XMLWrite/XMLRead pair that
''' round-trips the properties as lowercase child elements. XMLRead reads forward, remembers the
''' latest element name, gives the next text node to the matching property, and stops at the class's
''' own closing element or at end of input. The display field writes its enums as integers, while
''' grouping options write names and "True"/"False" text.
''' </summary>
<Serializable()> _
Public Class TraitViewportDisplayFieldObject


#Region "constructor"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region


#Region "class properties"

    ''' <summary>
    ''' Only this property feeds CollectionKey, so it decides which key the object gets.
    ''' </summary>
    Public Property Type As FOType = FOType.Decrement

    Public Property [Column] As Integer = 1

    Public Property Alignment As FOColumnAlignment = FOColumnAlignment.InsideColumnLeft

#End Region

#Region "public functions"

    ''' <summary>
    ''' The key is built from Type alone, so two field objects with the same Type get the same key
    ''' whatever their Column or Alignment.
    ''' </summary>
    Public Function CollectionKey() As String
        Return "k" & CStr(Me.Type)
    End Function

    ''' <summary>
    ''' Target must already exist; all three properties are overwritten, and nothing is shared
    ''' afterwards except the values themselves.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As TraitViewportDisplayFieldObject)

        Target.Type = Me.Type
        Target.Column = Me.Column
        Target.Alignment = Me.Alignment

    End Sub


#End Region

#Region " Subs and function for XML output"

    Public Sub XMLWrite(ByVal Writer As Xml.XmlWriter)
        Writer.WriteStartElement("TraitViewportDisplayFieldObject".ToLower)
        ' Enums are stored as their integer values, and XMLRead turns them back with CInt, so
        ' renumbering either enum changes what saved files mean.
        Writer.WriteElementString("Type".ToLower, CInt(Me.Type).ToString)
        Writer.WriteElementString("Column".ToLower, Me.Column.ToString)
        Writer.WriteElementString("Alignment".ToLower, CInt(Me.Alignment).ToString)
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Expects the reader to be inside this object's element; it consumes nodes up to and including
    ''' the closing tag.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As Xml.XmlReader) As Boolean

        Dim strData As String = ""
        Dim NodeName As String = ""

        Do While Reader.Read()
            Select Case Reader.NodeType
                Case Xml.XmlNodeType.Element
                    NodeName = Reader.Name

                ' An element with no text produces no Text node, so its property keeps whatever
                ' value it held before reading. Non-numeric text makes CInt throw.
                Case Xml.XmlNodeType.Text
                    strData = Reader.Value

                    Select Case NodeName
                        Case "Type".ToLower
                            Me.Type = CInt(strData)
                        Case "Column".ToLower
                            Me.Column = CInt(strData)
                        Case "Alignment".ToLower
                            Me.Alignment = CInt(strData)
                    End Select

                Case Xml.XmlNodeType.EndElement
                    ' Names are compared exactly in lowercase, matching what XMLWrite emits.
                    If Reader.Name = "TraitViewportDisplayFieldObject".ToLower Then
                        Exit Do
                    End If
            End Select
        Loop

        ' The result is True whether or not any field was found.
        Return True
    End Function


#End Region

End Class


<Serializable()> _
Public Class TraitViewportGroupingOptions


#Region "constructor"

    Public Sub New()
        MyBase.New()
    End Sub


#End Region

#Region "class properties"

    ''' <summary>
    ''' Read and written through the list-name helpers rather than as a number.
    ''' </summary>
    Public Property AppliesTo As TraitTypes = TraitTypes.Other

    Public Property GroupingType As ViewportGroupingType = ViewportGroupingType.None

    Public Property SpecifiedTag As String = ""

    Public Property IncludeTagPartInHeader As Boolean = True

    Public Property SpecifiedValuesOnly As Boolean = False

    Public Property SpecifiedValuesList As String = ""

    Public Property GroupsAtEnd As Boolean = False

#End Region

#Region "public functions"

    Public Sub CopyTo(ByVal Target As TraitViewportGroupingOptions)
        Target.AppliesTo = Me.AppliesTo
        Target.GroupingType = Me.GroupingType
        Target.SpecifiedTag = Me.SpecifiedTag
        Target.IncludeTagPartInHeader = Me.IncludeTagPartInHeader
        Target.SpecifiedValuesOnly = Me.SpecifiedValuesOnly
        Target.SpecifiedValuesList = Me.SpecifiedValuesList
        Target.GroupsAtEnd = Me.GroupsAtEnd

    End Sub

    ''' <summary>
    ''' Compares the same seven properties that CopyTo copies and returns False at the first
    ''' difference.
    ''' </summary>
    Public Function Matches(ByVal Target As TraitViewportGroupingOptions) As Boolean
        If Target.AppliesTo <> Me.AppliesTo Then
            Return False
        End If

        If Target.GroupingType <> Me.GroupingType Then
            Return False
        End If

        If Target.SpecifiedTag <> Me.SpecifiedTag Then
            Return False
        End If

        If Target.IncludeTagPartInHeader <> Me.IncludeTagPartInHeader Then
            Return False
        End If

        If Target.SpecifiedValuesOnly <> Me.SpecifiedValuesOnly Then
            Return False
        End If

        If Target.SpecifiedValuesList <> Me.SpecifiedValuesList Then
            Return False
        End If

        If Target.GroupsAtEnd <> Me.GroupsAtEnd Then
            Return False
        End If

        Return True

    End Function


#End Region

#Region " Subs and function for XML output"

    Public Function XMLRead(ByVal Reader As Xml.XmlReader) As Boolean

        Dim strData As String = ""
        Dim NodeName As String = ""

        Do While Reader.Read()
            Select Case Reader.NodeType
                Case Xml.XmlNodeType.Element
                    NodeName = Reader.Name
                Case Xml.XmlNodeType.Text
                    strData = Reader.Value

                    Select Case NodeName

                        ' Text goes through GetListToUseFromName, the reading counterpart of the
                        ' ReturnListNameNew call in XMLWrite.
                        Case "traittype"
                            Me.AppliesTo = GetListToUseFromName(strData)
                        Case "groupingtype"
                            ' Accepts "ByCategory", "bycategory", "ByCat", "bycat", "ByTag" and
                            ' "bytag". Any other spelling, such as "BYTAG" or "None", gives None.
                            Select Case strData
                                Case "ByCategory", "ByCategory".ToLower, "ByCat", "ByCat".ToLower
                                    Me.GroupingType = ViewportGroupingType.ByCategory
                                Case "ByTag", "ByTag".ToLower
                                    Me.GroupingType = ViewportGroupingType.ByTag
                                Case Else
                                    Me.GroupingType = ViewportGroupingType.None
                            End Select
                        Case "specifiedtag"
                            Me.SpecifiedTag = strData
                        Case "includetagpartinheader"
                            ' Only "false", in any case, clears the flag. Any other text, such as
                            ' "True", "no" or "0", sets it to True. This holds for all three
                            ' flags, including SpecifiedValuesOnly, which defaults to False.
                            Select Case strData.ToLower
                                Case "false"
                                    Me.IncludeTagPartInHeader = False
                                Case Else
                                    Me.IncludeTagPartInHeader = True
                            End Select
                        Case "specifiedvaluesonly"
                            Select Case strData.ToLower
                                Case "false"
                                    Me.SpecifiedValuesOnly = False
                                Case Else
                                    Me.SpecifiedValuesOnly = True
                            End Select
                        Case "specifiedvalueslist"
                            Me.SpecifiedValuesList = strData
                        Case "groupsatend"
                            Select Case strData.ToLower
                                Case "false"
                                    Me.GroupsAtEnd = False
                                Case Else
                                    Me.GroupsAtEnd = True
                            End Select

                    End Select
                Case Xml.XmlNodeType.EndElement
                    ' Ends at this class's closing tag. Unknown child elements are skipped because
                    ' their names match no case.
                    If Reader.Name = "groupingoptions" Then
                        Exit Do
                    End If
            End Select
        Loop

        Return True
    End Function


    Public Sub XMLWrite(ByVal Writer As Xml.XmlWriter)
        Writer.WriteStartElement("groupingoptions")
        Writer.WriteElementString("traittype", ReturnListNameNew(Me.AppliesTo))
        ' Writes the enum member's name, for example "ByTag", which the reader maps back.
        Writer.WriteElementString("groupingtype", System.Enum.GetName(GetType(ViewportGroupingType), Me.GroupingType))
        Writer.WriteElementString("specifiedtag", Me.SpecifiedTag)
        ' Boolean.ToString gives "True" or "False", and the reader compares them
        ' case-insensitively.
        Writer.WriteElementString("includetagpartinheader", Me.IncludeTagPartInHeader.ToString)
        Writer.WriteElementString("specifiedvaluesonly", Me.SpecifiedValuesOnly.ToString)
        Writer.WriteElementString("specifiedvalueslist", Me.SpecifiedValuesList)
        Writer.WriteElementString("groupsatend", Me.GroupsAtEnd.ToString)
        Writer.WriteEndElement()
    End Sub


#End Region

End Class
