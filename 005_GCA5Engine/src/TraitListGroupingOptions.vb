''' <summary>
''' Holds the settings for grouping a list of traits of one type (by category, by a chosen tag, or
''' not at all) plus header, value-filter and placement flags. CopyTo and Matches each cover all
''' eight properties, and XMLWrite and XMLRead save and load them as a groupingoptions element, so a
''' new setting must be added to all four and to the constructor. XMLWrite stores booleans as "-1"
''' or "0" and the grouping type by its enum name, which are forms XMLRead accepts back.
''' </summary>
<Serializable()> Public Class TraitListGroupingOptions
    Private _AppliesTo As TraitTypes
    Private _GroupingType As TraitGroupingType
    Private _SpecifiedTag As String
    Private _IncludeTagPartInHeader As Boolean
    Private _SpecifiedValuesOnly As Boolean
    ''' <summary>
    ''' Kept as one string and written and read back unchanged; nothing in this class splits it.
    ''' </summary>
    Private _SpecifiedValuesList As String
    Private _GroupsAtEnd As Boolean
    Private _TreatAsList As Boolean

    Public Property AppliesTo() As TraitTypes
        Get
            Return _AppliesTo
        End Get
        Set(ByVal value As TraitTypes)
            _AppliesTo = value
        End Set
    End Property

    Public Property GroupingType() As TraitGroupingType
        Get
            Return _GroupingType
        End Get
        Set(ByVal value As TraitGroupingType)
            _GroupingType = value
        End Set
    End Property

    Public Property SpecifiedTag() As String
        Get
            Return _SpecifiedTag
        End Get
        Set(ByVal value As String)
            _SpecifiedTag = value
        End Set
    End Property

    Public Property IncludeTagPartInHeader() As Boolean
        Get
            Return _IncludeTagPartInHeader
        End Get
        Set(ByVal value As Boolean)
            _IncludeTagPartInHeader = value
        End Set
    End Property

    Public Property SpecifiedValuesOnly() As Boolean
        Get
            Return _SpecifiedValuesOnly
        End Get
        Set(ByVal value As Boolean)
            _SpecifiedValuesOnly = value
        End Set
    End Property

    Public Property SpecifiedValuesList() As String
        Get
            Return _SpecifiedValuesList
        End Get
        Set(ByVal value As String)
            _SpecifiedValuesList = value
        End Set
    End Property

    Public Property GroupsAtEnd() As Boolean
        Get
            Return _GroupsAtEnd
        End Get
        Set(ByVal value As Boolean)
            _GroupsAtEnd = value
        End Set
    End Property

    Public Property TreatAsList() As Boolean
        Get
            Return _TreatAsList
        End Get
        Set(ByVal value As Boolean)
            _TreatAsList = value
        End Set
    End Property

    ''' <summary>
    ''' Copies every setting onto Target, overwriting its values; Target must not be Nothing.
    ''' </summary>
    Sub CopyTo(ByVal Target As TraitListGroupingOptions)
        Target.AppliesTo = AppliesTo
        Target.GroupingType = GroupingType
        Target.SpecifiedTag = SpecifiedTag
        Target.IncludeTagPartInHeader = IncludeTagPartInHeader
        Target.SpecifiedValuesOnly = SpecifiedValuesOnly
        Target.SpecifiedValuesList = SpecifiedValuesList
        Target.GroupsAtEnd = GroupsAtEnd
        Target.TreatAsList = TreatAsList
    End Sub

    ''' <summary>
    ''' True only when all eight settings are equal between this object and Target.
    ''' </summary>
    Function Matches(ByVal Target As TraitListGroupingOptions) As Boolean
        If Target.AppliesTo <> AppliesTo Then Return False
        If Target.GroupingType <> GroupingType Then Return False
        If Target.SpecifiedTag <> SpecifiedTag Then Return False
        If Target.IncludeTagPartInHeader <> IncludeTagPartInHeader Then Return False
        If Target.SpecifiedValuesOnly <> SpecifiedValuesOnly Then Return False
        If Target.SpecifiedValuesList <> SpecifiedValuesList Then Return False
        If Target.GroupsAtEnd <> GroupsAtEnd Then Return False
        If Target.TreatAsList <> TreatAsList Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Reads forward from the reader's current position, filling properties from child elements
    ''' until the closing groupingoptions tag, so the caller should position the reader at the
    ''' opening tag. The name of the last element seen decides which property a text node sets;
    ''' unknown element names are ignored.
    ''' </summary>
    Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean
        Dim TagName As String = ""
        Dim TagValue As String

        ' If the closing tag is never found, the loop runs to the end of the input. Elements with
        ' no text produce no Text node, so their properties keep their current values.
        Do While Reader.Read()
            Select Case Reader.NodeType
                Case Xml.XmlNodeType.Element
                    TagName = Reader.Name
                Case Xml.XmlNodeType.Text
                    TagValue = Reader.Value
                    Select Case TagName
                        Case "traittype"
                            ' The list name XMLWrite writes via ReturnListNameNew is converted
                            ' here by GetListToUseFromName.
                            AppliesTo = GetListToUseFromName(TagValue)
                        Case "groupingtype"
                            Select Case TagValue
                                ' Matching is case-sensitive apart from the listed spellings:
                                ' "ByCategory", "bycategory", "ByCat" and "bycat" give ByCategory,
                                ' while for example "BYTAG" falls to None.
                                Case "ByCategory", "ByCategory".ToLower, "ByCat", "ByCat".ToLower
                                    GroupingType = TraitGroupingType.ByCategory
                                Case "ByTag", "ByTag".ToLower
                                    GroupingType = TraitGroupingType.ByTag
                                Case Else
                                    GroupingType = TraitGroupingType.None
                            End Select
                        Case "specifiedtag"
                            SpecifiedTag = TagValue
                        Case "includetagpartinheader"
                            ' Any text other than "0" means True, so both "-1" from XMLWrite and
                            ' "1" set the flag.
                            If TagValue = "0" Then
                                IncludeTagPartInHeader = False
                            Else
                                IncludeTagPartInHeader = True
                            End If
                        Case "specifiedvaluesonly"
                            If TagValue = "0" Then
                                SpecifiedValuesOnly = False
                            Else
                                SpecifiedValuesOnly = True
                            End If
                        Case "specifiedvalueslist"
                            SpecifiedValuesList = TagValue
                        Case "groupsatend"
                            If TagValue = "0" Then
                                GroupsAtEnd = False
                            Else
                                GroupsAtEnd = True
                            End If
                        Case "treataslist"
                            If TagValue = "0" Then
                                TreatAsList = False
                            Else
                                TreatAsList = True
                            End If
                    End Select
                ' Only the groupingoptions closing tag stops reading; end tags of child elements
                ' are passed over.
                Case Xml.XmlNodeType.EndElement
                    If Reader.Name = "groupingoptions" Then
                        Exit Do
                    End If
            End Select
        Loop

        ' Always True; the result does not report missing or unrecognized values.
        Return True

    End Function

    ''' <summary>
    ''' Writes a complete groupingoptions element with all eight settings in a fixed order; empty
    ''' strings still produce their elements.
    ''' </summary>
    Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        Dim strGroupingTypeChangedFromEnum As String

        Writer.WriteStartElement("groupingoptions")
        Writer.WriteElementString("traittype", ReturnListNameNew(AppliesTo))
        ' The enum's own name is written, e.g. ByTag, which XMLRead maps back; GetName gives
        ' Nothing for a value not defined in TraitGroupingType.
        strGroupingTypeChangedFromEnum = [Enum].GetName(GetType(TraitGroupingType), GroupingType)
        Writer.WriteElementString("groupingtype", strGroupingTypeChangedFromEnum)
        Writer.WriteElementString("specifiedtag", SpecifiedTag)
        If IncludeTagPartInHeader Then
            ' True is written as "-1", the numeric value of True in VB, which XMLRead reads back
            ' as any text other than "0".
            Writer.WriteElementString("includetagpartinheader", "-1")
        Else
            Writer.WriteElementString("includetagpartinheader", "0")
        End If
        If SpecifiedValuesOnly Then
            Writer.WriteElementString("specifiedvaluesonly", "-1")
        Else
            Writer.WriteElementString("specifiedvaluesonly", "0")
        End If
        Writer.WriteElementString("specifiedvalueslist", SpecifiedValuesList)
        If GroupsAtEnd Then
            Writer.WriteElementString("groupsatend", "-1")
        Else
            Writer.WriteElementString("groupsatend", "0")
        End If
        If TreatAsList Then
            Writer.WriteElementString("treataslist", "-1")
        Else
            Writer.WriteElementString("treataslist", "0")
        End If
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Defaults are type Other, no grouping, the tag part shown in headers, every other flag off,
    ''' and empty strings.
    ''' </summary>
    Public Sub New()
        _AppliesTo = TraitTypes.Other
        _GroupingType = TraitGroupingType.None
        _SpecifiedTag = ""
        _IncludeTagPartInHeader = True
        _SpecifiedValuesOnly = False
        _SpecifiedValuesList = ""
        _GroupsAtEnd = False
        _TreatAsList = False
    End Sub

End Class
