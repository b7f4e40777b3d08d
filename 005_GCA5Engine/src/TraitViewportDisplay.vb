' Holds one saved display layout for a trait list: its name, description, filter and sort
' settings, ordered columns, keyed field objects, the set of trait-type names it is designed for,
' and its grouping and decoration settings. A layout is stored as a "traitviewportdisplay" XML
' element whose child names are all lower case. XMLRead walks the reader to that element's end and
' passes the columns, fieldobjects and groupingoptions blocks to helpers and child objects, each
' of which reads up to its own end element. GetOptions turns the editable settings into an options
' sheet and SetOptions reads the same option names back, so the two must be changed together.
' TraitViewportDisplayColumn is the per-column record, with its own copy and XML round trip.
Imports GCA5Engine.TraitViewportDisplayColumn
Imports GCA5Engine.TraitViewportDisplayFieldObject

''' <summary>
''' Column and field-object positions are 1-based throughout, matching
''' Microsoft.VisualBasic.Collection indexing.
''' </summary>
<System.Serializable()> _
Public Class TraitViewportDisplay

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   SUMMARY
    '   Designed to hold the information in a XML file for a Traitgroup,
    '       supporting the storage of all kinds of display options.
    '   
    '   Should be easy to store and retrieve from a XML file
    '   Saved columns, and field objects for display
    '       adapted from earlier vbdisplayprofile work
    '   Saved designated factions
    '   Saved filters
    '   Saved sorting directions
    '   Saved columns
    '   Saved grouping preferences
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''' 
    Private MyColumns As New Collection
    ''' <summary>
    ''' Keyed list of TraitViewportDisplayFieldObject. Collection keys compare without regard to
    ''' case, and adding a key that already exists raises an error, so callers check Contains first.
    ''' </summary>
    Private MyFieldObjects As New Collection

    ''''''''''''''''''''
    '   The PROPERTIES
    ''''''''''''''''''''

    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property CurrentDisplayCategory As String = "" '   this could be all, groups or traits for starters

    Public Property UseCustomFilter As Boolean = False
    Public Property CustomFilter As String = ""

    Public Property OrderBy As String = ""
    ''' <summary>
    ''' 1-based column number; 0 is the default before one is chosen.
    ''' </summary>
    Public Property OrderByColumn As Integer = 0
    ''' <summary>
    ''' 1-based number of the column that holds the trait name; GetOptions offers the values "1"
    ''' through the column count.
    ''' </summary>
    Public Property NameColumn As Integer = 1
    ''' <summary>
    ''' Holds names produced by ReturnListNameNew, each added with itself as key, so Contains(name)
    ''' tests membership and a name can appear at most once.
    ''' </summary>
    Public Property DesignedFor As New Collection
    Public Property IncludeInUnifiedView As Boolean = True
    Public Property IncludeInClassicView As Boolean = True
    Public Property GroupingOptions As New TraitViewportGroupingOptions
    Public Property Decoration As New TraitViewportDisplayDecoration


    ''' <summary>
    ''' Replaces the field initializers with fresh instances, so every new display owns its own
    ''' collections and child option objects.
    ''' </summary>
    Public Sub New()

        MyColumns = New Collection
        MyFieldObjects = New Collection


        GroupingOptions = New TraitViewportGroupingOptions
        Decoration = New TraitViewportDisplayDecoration

        DesignedFor = New Collection
    End Sub


    ''' <summary>
    ''' Joins the two texts with a semicolon, e.g. Name "Skills" and Description "Basic" give
    ''' "Skills; Basic".
    ''' </summary>
    Public Overrides Function ToString() As String

        Return Name & "; " & Description

    End Function


    ''' <summary>
    ''' Lower-casing makes the key match any capitalisation of the same name.
    ''' </summary>
    Public Function CollectionKey() As String

        Return Name.ToLower

    End Function


    ''' <summary>
    ''' Overwrites Target with this display's settings. Columns and field objects are rebuilt as new
    ''' objects through their own CopyTo, so later edits to either display do not touch the other.
    ''' </summary>
    Public Sub CopyTo(ByVal Target As TraitViewportDisplay)

        Target.Name = Name
        Target.Description = Description
        Target.CurrentDisplayCategory = CurrentDisplayCategory
        Target.CustomFilter = CustomFilter
        Target.OrderBy = OrderBy
        Target.OrderByColumn = OrderByColumn
        Target.UseCustomFilter = UseCustomFilter
        Target.NameColumn = NameColumn
        Target.IncludeInUnifiedView = IncludeInUnifiedView
        Target.IncludeInClassicView = IncludeInClassicView

        ' Target's lists are emptied first, so the copy replaces its contents rather than
        ' appending to them.
        Target.ClearColumns()
        Dim NewColumn As TraitViewportDisplayColumn
        For Each Column As TraitViewportDisplayColumn In MyColumns
            NewColumn = New TraitViewportDisplayColumn
            Column.CopyTo(NewColumn)
            Target.AddColumn(NewColumn)
        Next

        Target.ClearFieldObjects()
        Dim NewFieldObject As TraitViewportDisplayFieldObject
        For Each FieldObject As TraitViewportDisplayFieldObject In MyFieldObjects
            NewFieldObject = New TraitViewportDisplayFieldObject
            FieldObject.CopyTo(NewFieldObject)
            ' AddFieldObject keys each copy by its CollectionKey, so two source entries with the
            ' same CollectionKey would raise a duplicate-key error here.
            Target.AddFieldObject(NewFieldObject)
        Next

        ' DesignedFor is cleared before refilling, and the source's keys are already unique, so
        ' the keyed Add calls below cannot collide.
        Target.ClearDesignedFor()

        Dim Item As String
        For Each Item In DesignedFor
            Target.DesignedFor.Add(Item, Item)
        Next

        ' Grouping and decoration settings are copied into Target's existing child objects, not by
        ' replacing those objects.
        GroupingOptions.CopyTo(Target.GroupingOptions)

        Decoration.CopyTo(Target.Decoration)

    End Sub

    ''' <summary>
    ''' Writes the whole display as one element. Numbers and Booleans are written with ToString,
    ''' which gives "True"/"False" for the Boolean values XMLRead parses back. Decoration is not
    ''' written by this method.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)

        Writer.WriteStartElement("traitviewportdisplay")

        '   simple values
        Writer.WriteElementString("Name".ToLower, Name)
        Writer.WriteElementString("Description".ToLower, Description)
        Writer.WriteElementString("CurrentDisplayCategory".ToLower, CurrentDisplayCategory)
        Writer.WriteElementString("CustomFilter".ToLower, CustomFilter)
        Writer.WriteElementString("OrderBy".ToLower, OrderBy)
        Writer.WriteElementString("OrderByColumn".ToLower, OrderByColumn.ToString)
        Writer.WriteElementString("NameColumn".ToLower, NameColumn.ToString)
        Writer.WriteElementString("UseCustomFilter".ToLower, UseCustomFilter.ToString)
        Writer.WriteElementString("IncludeInUnifiedView".ToLower, IncludeInUnifiedView.ToString)
        Writer.WriteElementString("IncludeInClassicView".ToLower, IncludeInClassicView.ToString)

        '   LIST of Columns
        If MyColumns.Count > 0 Then
            Writer.WriteStartElement("columns")
            Writer.WriteAttributeString("count", MyColumns.Count.ToString)
            ' Writing by 1-based index keeps the columns in their display order.
            For I As Integer = 1 To MyColumns.Count
                Dim NextColumn As TraitViewportDisplayColumn = MyColumns.Item(I)
                NextColumn.XMLWrite(Writer)
            Next
            Writer.WriteEndElement()
        End If

        '   LIST of Field Objects
        If MyFieldObjects.Count > 0 Then
            Writer.WriteStartElement("fieldobjects")
            Writer.WriteAttributeString("count", MyFieldObjects.Count.ToString)
            For K As Integer = 1 To MyFieldObjects.Count
                Dim NextFieldObject As TraitViewportDisplayFieldObject = MyFieldObjects.Item(K)
                NextFieldObject.XMLWrite(Writer)
            Next
            Writer.WriteEndElement()
        End If

        ' Trait-type names are stored as one comma-separated element. For names A and B the loop
        ' builds "A, B, ", Trim leaves "A, B,", and RemoveFromEnd is handed that string to drop
        ' the final comma.
        If DesignedFor.Count > 0 Then
            Dim DesignedForString As String = ""
            Dim NextFaction As String
            For Each NextFaction In DesignedFor
                DesignedForString = DesignedForString + NextFaction + ", "
            Next
            DesignedForString = RemoveFromEnd(DesignedForString.Trim, ",", True)
            Writer.WriteElementString("DesignedFor".ToLower, DesignedForString)
        End If


        '   GROUPING options
        GroupingOptions.XMLWrite(Writer)

        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Fills this display from Reader, which must be positioned inside a traitviewportdisplay
    ''' element. It returns True in every case. Elements that are absent or empty leave their
    ''' properties at their current values, because empty elements produce no text node.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean

        Dim NodeName As String = ""

        ' Columns start from an empty list before reading. Field objects and DesignedFor are added
        ' to whatever they already hold.
        MyColumns = New Collection
        Dim Temp As String()

        ' Element names are remembered and acted on when their text node arrives; the columns,
        ' fieldobjects and groupingoptions blocks are read as soon as their element starts. Names
        ' are matched in lower case because XMLWrite writes them that way. The loop stops at this
        ' display's own end element.
        Do While Reader.Read

            Select Case Reader.NodeType
                Case Xml.XmlNodeType.Element
                    ' NodeName stays set until the next element starts. After a block helper
                    ' returns on its own end element, stray text is therefore matched against
                    ' "columns" or "fieldobjects" and ignored.
                    NodeName = Reader.Name

                    Select Case NodeName

                        Case "columns"
                            XMLReadColumnsBlock(Reader)

                        Case "fieldobjects"
                            XMLReadFieldObjectsBlock(Reader)
                        Case "groupingoptions"
                            GroupingOptions.XMLRead(Reader)

                    End Select
                Case Xml.XmlNodeType.Text
                    Dim CurrentText As String = Reader.Value

                    Select Case NodeName

                        Case "Name".ToLower
                            Me.Name = CurrentText
                        Case "Description".ToLower
                            Me.Description = CurrentText
                        Case "CurrentDisplayCategory".ToLower
                            Me.CurrentDisplayCategory = CurrentText
                        Case "CustomFilter".ToLower
                            Me.CustomFilter = CurrentText
                        Case "OrderBy".ToLower
                            Me.OrderBy = CurrentText
                        Case "OrderByColumn".ToLower
                            ' Text is converted to Integer implicitly, so non-numeric text raises
                            ' a conversion error here.
                            Me.OrderByColumn = CurrentText
                        Case "NameColumn".ToLower
                            Me.NameColumn = CurrentText
                        Case "UseCustomFilter".ToLower
                            ' Only "false", in any case, gives False; any other text, including
                            ' "True" as written by XMLWrite, gives True.
                            Select Case CurrentText.ToLower
                                Case "false"
                                    UseCustomFilter = False
                                Case Else
                                    UseCustomFilter = True
                            End Select
                        Case "IncludeInUnifiedView".ToLower
                            Select Case CurrentText.ToLower
                                Case "false"
                                    IncludeInUnifiedView = False
                                Case Else
                                    IncludeInUnifiedView = True
                            End Select
                        Case "IncludeInClassicView".ToLower
                            Select Case CurrentText.ToLower
                                Case "false"
                                    IncludeInClassicView = False
                                Case Else
                                    IncludeInClassicView = True
                            End Select
                        Case "DesignedFor".ToLower
                            ' Splits the comma list from XMLWrite and adds the trimmed, non-blank
                            ' names from index 1 to the upper bound, skipping names already held.
                            If CurrentText <> "" Then
                                Temp = ParseArray(CurrentText, ",", ParserMatch.None)
                                Dim I As Integer
                                Dim Item As String
                                For I = 1 To UBound(Temp)
                                    Item = Temp(I)
                                    If Item.Trim <> "" Then
                                        ' The Contains check is what keeps a repeated name in the
                                        ' file from raising a duplicate-key error.
                                        If Not DesignedFor.Contains(Item.Trim) Then
                                            DesignedFor.Add(Item.Trim, Item.Trim)
                                        End If
                                    End If
                                Next
                            End If


                        Case Else


                    End Select

                Case Xml.XmlNodeType.EndElement

                    ' Only this display's own end element stops the loop; child end elements pass
                    ' through to the Case Else branch.
                    If Reader.Name = "traitviewportdisplay" Then
                        Exit Do
                    End If
                Case Else

            End Select
        Loop

        Return True

    End Function


    ''' <summary>
    ''' Reads column elements until the closing "columns" tag. Each column element is handed to the
    ''' column's own XMLRead, which consumes it up to its end element. A column is added only when
    ''' that call returns True.
    ''' </summary>
    Public Function XMLReadColumnsBlock(ByVal reader As System.Xml.XmlReader) As Boolean

        Dim NewColumn As TraitViewportDisplayColumn

        Do While reader.Read

            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element


                    ' Other element names inside the block are skipped, but their text nodes are
                    ' still read past by this loop.
                    If reader.Name = "TraitViewportDisplayColumn".ToLower Then
                        NewColumn = New TraitViewportDisplayColumn
                        If NewColumn.XMLRead(reader) Then
                            MyColumns.Add(NewColumn)
                        End If
                    End If

                Case Xml.XmlNodeType.EndElement

                    If reader.Name = "columns" Then
                        Exit Do
                    End If
                Case Else

            End Select

        Loop

        Return True

    End Function


    ''' <summary>
    ''' Same pattern as XMLReadColumnsBlock, ending at the closing "fieldobjects" tag.
    ''' </summary>
    Public Function XMLReadFieldObjectsBlock(ByVal reader As System.Xml.XmlReader) As Boolean

        Dim NewFieldObject As TraitViewportDisplayFieldObject

        Do While reader.Read

            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element

                    If reader.Name = "TraitViewportDisplayFieldObject".ToLower Then
                        NewFieldObject = New TraitViewportDisplayFieldObject
                        If NewFieldObject.XMLRead(reader) Then
                            ' Field objects read from XML are added without a key, so they cannot
                            ' later be found by FieldObject(String) or RemoveFieldObject(String).
                            MyFieldObjects.Add(NewFieldObject)
                        End If
                    End If

                Case Xml.XmlNodeType.EndElement

                    If reader.Name = "fieldobjects" Then
                        Exit Do
                    End If
                Case Else

            End Select

        Loop

        Return True

    End Function


    '   COLUMNS

    Public Function Columns() As Microsoft.VisualBasic.Collection

        ' Returns the live internal collection rather than a copy, so changes made through it
        ' change this display.
        Return MyColumns

    End Function


    ''' <summary>
    ''' Returns Nothing for any index outside 1 to the column count instead of letting Collection
    ''' raise an error.
    ''' </summary>
    Public Function Column(ByVal index As Integer) As TraitViewportDisplayColumn

        If index < 1 Then
            Return Nothing
        ElseIf index > MyColumns.Count Then
            Return Nothing
        Else
            Return MyColumns.Item(index)
        End If

    End Function


    Public Sub AddColumn(ByVal NewColumn As TraitViewportDisplayColumn)

        MyColumns.Add(NewColumn)

    End Sub


    ''' <summary>
    ''' Builds and appends a column from plain values; the remaining column properties keep their
    ''' defaults, such as Far alignment.
    ''' </summary>
    Public Sub AddColumn(ByVal Subhead As String, _
                            ByVal SortField As String, _
                            ByVal Tag As String, _
                            ByVal WidthText As String)

        Dim NewColumn As New TraitViewportDisplayColumn
        NewColumn.Subhead = Subhead
        NewColumn.SortField = SortField
        NewColumn.WidthText = WidthText
        NewColumn.Tag = Tag

        MyColumns.Add(NewColumn)

    End Sub


    ''' <summary>
    ''' Like the shorter overload, but also sets numeric sorting and whether Tag holds pre-formatted
    ''' text.
    ''' </summary>
    Public Sub AddColumn(ByVal Subhead As String, _
                            ByVal SortField As String, _
                            ByVal SortFieldIsNumeric As Boolean, _
                                ByVal Tag As String, _
                                    ByVal WidthText As String, Optional ByVal TagIsActuallyFormatted As Boolean = False)

        Dim NewColumn As New TraitViewportDisplayColumn
        NewColumn.Subhead = Subhead
        NewColumn.SortField = SortField
        NewColumn.SortFieldIsNumeric = SortFieldIsNumeric
        NewColumn.WidthText = WidthText
        NewColumn.Tag = Tag
        NewColumn.TagIsFormatted = TagIsActuallyFormatted

        MyColumns.Add(NewColumn)

    End Sub

    ''' <summary>
    ''' Position is a 1-based index of an existing column. The new column takes that number, and the
    ''' one that was there moves up by one; an out-of-range position makes Collection raise an
    ''' error.
    ''' </summary>
    Public Sub InsertColumnBefore(ByVal Column As TraitViewportDisplayColumn, ByVal Position As Integer)

        MyColumns.Add(Column, Before:=Position)

    End Sub


    ''' <summary>
    ''' The new column lands at Position + 1; Position must name an existing column.
    ''' </summary>
    Public Sub InsertColumnAfter(ByVal Column As TraitViewportDisplayColumn, ByVal Position As Integer)

        MyColumns.Add(Column, After:=Position)

    End Sub


    ''' <summary>
    ''' There is no bounds check, so an index outside 1 to the count raises an error from
    ''' Collection.
    ''' </summary>
    Public Sub RemoveColumn(ByVal index As Integer)

        MyColumns.Remove(index)

    End Sub


    Public Sub ClearColumns()

        MyColumns.Clear()

    End Sub

    Public Function NumColumns() As Integer

        Return MyColumns.Count

    End Function

    '   FIELD OBJECTS

    Public Sub ClearFieldObjects()

        MyFieldObjects.Clear()

    End Sub


    Public Function NumFieldObjects() As Integer

        Return MyFieldObjects.Count

    End Function

    ''' <summary>
    ''' Adds under the object's CollectionKey; a key that is already present raises an error, since
    ''' no Contains check is made here.
    ''' </summary>
    Public Sub AddFieldObject(ByVal NewFieldObject As TraitViewportDisplayFieldObject)

        MyFieldObjects.Add(NewFieldObject, NewFieldObject.CollectionKey)

    End Sub


    ''' <summary>
    ''' Simplified way to setup a table
    ''' </summary>
    ''' <param name="ObjectType">From FOType</param>
    ''' <param name="Column">Which column?</param>
    ''' <param name="Alignment">Alignment factor, from FOColumnAlignment</param>
    ''' <remarks></remarks>
    Public Sub AddFieldObject(ByVal ObjectType As FOType, ByVal Column As Integer, ByVal Alignment As FOColumnAlignment)

        ' Builds a field object from the arguments. The Contains check looks for its CollectionKey
        ' and returns quietly if that key is already present; otherwise the object is stored under
        ' a key of "k" followed by the type value.
        Dim NewFieldObject As New TraitViewportDisplayFieldObject
        NewFieldObject.Type = ObjectType
        NewFieldObject.Column = Column
        NewFieldObject.Alignment = Alignment

        '   IF a field object of this type and column is ALREADY present,
        '       decline to add this duplicate field object and just let it go
        '       by quietly adding nothing.
        If MyFieldObjects.Contains(NewFieldObject.CollectionKey) Then
            '   FIELD object found
            '   don't add to the list
            Exit Sub
        Else
            '   fieldobject not defined in list
            '   add it to the list
            MyFieldObjects.Add(NewFieldObject, "k" & NewFieldObject.Type)
        End If

    End Sub


    ''' <summary>
    ''' Out-of-range indexes are ignored instead of raising an error.
    ''' </summary>
    Public Sub RemoveFieldObject(ByVal index As Integer)

        If index < 1 Then
            Exit Sub
        ElseIf index > MyFieldObjects.Count Then
            Exit Sub
        Else
            MyFieldObjects.Remove(index)
        End If

    End Sub


    ''' <summary>
    ''' Removes by key and does nothing if the key is not present.
    ''' </summary>
    Public Sub RemoveFieldObject(ByVal index As String)

        If MyFieldObjects.Contains(index) Then
            MyFieldObjects.Remove(index)
        End If

    End Sub


    ''' <summary>
    ''' Live internal collection, as with Columns.
    ''' </summary>
    Public Function FieldObjects() As Microsoft.VisualBasic.Collection

        Return MyFieldObjects

    End Function


    Public Function FieldObject(ByVal index As Integer) As TraitViewportDisplayFieldObject

        If index < 1 Then
            Return Nothing
        ElseIf index > MyFieldObjects.Count Then
            Return Nothing
        Else
            Return MyFieldObjects.Item(index)
        End If

    End Function


    ''' <summary>
    ''' Looks up by key and returns Nothing when the key is absent.
    ''' </summary>
    Public Function FieldObject(ByVal index As String) As TraitViewportDisplayFieldObject

        If MyFieldObjects.Contains(index) Then
            Return MyFieldObjects.Item(index)
        Else
            Return Nothing
        End If

    End Function

    '   OPTIONS MANAGEMENT

    Public Sub GetOptions(ByVal Options As SheetOptionsManager)

        '   NOTE: many of the options will likely have these functions
        '   can be simplify merely by getting/setting the options
        '   this class understands that the TraitGroup is a child object
        '   of the TraitGroupAlpha Object

        '   This procedure merely gets the options that are relevant
        '   to the traitgroup level settings

        Dim NewFormat As New SheetOptionDisplayFormat
        ' Pale info-colored format used for the explanatory caption under the name-column choice.
        NewFormat.BackColor = SystemColors.Info
        NewFormat.CaptionLocalBackColor = SystemColors.Info


        Dim NewCaptionFormat As New SheetOptionDisplayFormat
        NewCaptionFormat.ForeColor = Color.White
        NewCaptionFormat.BackColor = Color.DimGray
        NewCaptionFormat.BoxDescriptionForeColor = Color.Black
        NewCaptionFormat.BoxDescriptionBackColor = Color.LightGray

        Dim NewOption As SheetOption
        Dim CalloutFormat As New SheetOptionDisplayFormat
        CalloutFormat.ForeColor = Color.White
        CalloutFormat.BackColor = Color.Goldenrod
        CalloutFormat.BoxDescriptionForeColor = SystemColors.InfoText
        CalloutFormat.BoxDescriptionBackColor = SystemColors.Info
        ' The notes box and the "General" box are headings only; SetOptions reads neither of them
        ' back.
        NewOption = New SheetOption
        NewOption.Name = "Display_Notes_Box"
        NewOption.Type = OptionType.Box
        NewOption.Value = "Note"
        NewOption.UserPrompt = "Font sizes are set generally in GCA, so picking a font size here will not affect the actual size used in the trait lists."
        NewOption.DisplayFormat = CalloutFormat
        Dim U As Boolean = Options.AddOption(NewOption)

        NewOption = New SheetOption
        NewOption.Name = "Display_General_Box"
        NewOption.Type = OptionType.Box
        NewOption.Value = "General"
        NewOption.UserPrompt = "General settings."
        NewOption.DisplayFormat = NewCaptionFormat
        U = Options.AddOption(NewOption)

        NewOption = New SheetOption
        NewOption.Name = "Display_NameColumn"
        NewOption.Type = OptionType.List
        NewOption.UserPrompt = "Name Column?"
        ' The list shows 1-based column numbers as text; with three columns it offers "1", "2" and
        ' "3". With no columns, Dim gives an empty array of upper bound -1 and no choices are
        ' listed.
        NewOption.DefaultValue = NameColumn.ToString
        NewOption.Value = NameColumn.ToString
        Dim NameColumnList(Columns.Count - 1) As String
        For R As Integer = 0 To Me.Columns.Count - 1
            NameColumnList(R) = (R + 1).ToString
        Next
        NewOption.List = NameColumnList
        U = Options.AddOption(NewOption)

        NewOption = New SheetOption
        NewOption.Name = "Display_Name_Caption"
        NewOption.Type = OptionType.Caption
        NewOption.UserPrompt = "In addition to being the column with the trait's name, the Name Column is also the column where symbols and hierarchy lines will be drawn."
        NewOption.DisplayFormat = NewFormat
        U = Options.AddOption(NewOption)

        NewOption = New SheetOption
        NewOption.Name = "Display_DesignedFor"
        NewOption.Type = OptionType.ListArray
        NewOption.UserPrompt = "Designed For?"
        Dim Name As String = ""
        Dim Namelist(11) As String
        Dim Selectlist(11) As Boolean
        For I As Integer = 0 To 11
            Name = ReturnListNameNew(I + 1)
            Namelist(I) = Name
            If DesignedFor.Contains(Name) Then
                Selectlist(I) = True
            Else
                Selectlist(I) = False
            End If
        Next
        NewOption.DefaultValue = Selectlist
        NewOption.Value = Selectlist
        NewOption.List = Namelist
        ' The Boolean results of AddOption are stored in U and not used.
        U = Options.AddOption(NewOption)

        '   GROUPING options
        '   This is handled separately differently now.


        '   Decoration options
        Me.Decoration.GetOptions(Options)

    End Sub

    ''' <summary>
    ''' Builds a fresh options sheet named after this display and fills it through GetOptions.
    ''' </summary>
    Public Function GetOptionsSheet() As SheetOptionsManager

        Dim MyOptions As New SheetOptionsManager(Name)
        GetOptions(MyOptions)
        Return MyOptions

    End Function


    ''' <summary>
    ''' Expects a manager filled by GetOptions, because it reads back the "Display_NameColumn" and
    ''' "Display_DesignedFor" options by name.
    ''' </summary>
    Public Sub SetOptions(ByVal Options As SheetOptionsManager)

        '   NOTE: Indeed some settings are handled elsewhere or are just pointless

        '   The below settings are handled elsewhere
        '   leave use custom filter set by groups
        '   don't theoretically use specific groups (set to FALSE) in GetOptions
        '   oh, leave specific groups listed here.

        Dim I As Integer

        Dim O As SheetOption
        Dim Temp() As Boolean


        O = Options.SheetOption("Display_NameColumn")
        ' The option value is converted implicitly to Integer, e.g. the list choice "2" becomes
        ' NameColumn 2.
        NameColumn = O.Value


        O = Options.SheetOption("Display_DesignedFor")
        ' Expects the twelve-slot Boolean array that GetOptions created.
        Temp = O.Value
        ClearDesignedFor()
        ' Reverses the GetOptions mapping: slot I - 1 becomes type I, so a tick in slot 0 adds
        ' ReturnListNameNew(1).
        For I = 1 To 12
            If Temp(I - 1) = True Then AddDesignedFor(I)
        Next

        Decoration.SetOptions(Options)

    End Sub


    ''' <summary>
    ''' Converts the trait type to its list name and adds it once; the early exit avoids a
    ''' duplicate-key error.
    ''' </summary>
    Public Sub AddDesignedFor(ByVal TraitType As TraitTypes)

        Dim Name As String = ReturnListNameNew(TraitType)
        If DesignedFor.Contains(Name) Then Exit Sub
        DesignedFor.Add(Name, Name)

    End Sub


    ''' <summary>
    ''' Leaves exactly one designated type.
    ''' </summary>
    Public Sub SetDesignedFor(ByVal TraitType As TraitTypes)

        DesignedFor.Clear()
        AddDesignedFor(TraitType)

    End Sub


    Public Sub ClearDesignedFor()

        DesignedFor.Clear()

    End Sub

End Class

''' <summary>
''' Single column of a display: its width text, heading, sort field and its numeric flag, alignment,
''' and the tag with a flag for pre-formatted tags.
''' </summary>
<System.Serializable()> _
Public Class TraitViewportDisplayColumn

    ''' <summary>
    ''' Copied by CopyTo but not written by XMLWrite, so a column read back from XML keeps Index at
    ''' 0.
    ''' </summary>
    Property Index As Integer = 0
    Property WidthText As String = ""
    Property Subhead As String = ""
    Property SortField As String = ""
    Property SortFieldIsNumeric As Boolean = False
    ''' <summary>
    ''' Defaults to Far; it is stored in XML as the enum's integer value.
    ''' </summary>
    Property Alignment As StringAlignment = StringAlignment.Far
    Property Tag As String = ""
    Property TagIsFormatted As Boolean = False

    Public Sub CopyTo(ByVal Target As TraitViewportDisplayColumn)

        Target.Index = Index
        Target.WidthText = WidthText
        Target.Subhead = Subhead
        Target.SortField = SortField
        Target.SortFieldIsNumeric = SortFieldIsNumeric
        Target.Alignment = Alignment
        Target.Tag = Tag
        Target.TagIsFormatted = TagIsFormatted

    End Sub

    ''' <summary>
    ''' Writes one lower-case "traitviewportdisplaycolumn" element whose children match the names
    ''' XMLRead expects.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)

        Writer.WriteStartElement("TraitViewportDisplayColumn".ToLower)

        Writer.WriteElementString("WidthText".ToLower, WidthText)
        Writer.WriteElementString("Subhead".ToLower, Subhead)
        Writer.WriteElementString("SortField".ToLower, SortField)
        Writer.WriteElementString("SortFieldIsNumeric".ToLower, SortFieldIsNumeric.ToString)
        Writer.WriteElementString("Alignment".ToLower, CInt(Alignment).ToString)
        Writer.WriteElementString("Tag".ToLower, Tag)

        Writer.WriteElementString("TagIsFormatted".ToLower, TagIsFormatted.ToString)

        Writer.WriteEndElement()

    End Sub


    ''' <summary>
    ''' Reads from just after the column's start element up to its matching end element, keeping the
    ''' last element name seen so each text node goes to the right property. It always returns True.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As System.Xml.XmlReader) As Boolean

        Dim NodeName As String = ""
        Do While Reader.Read

            Select Case Reader.NodeType
                Case Xml.XmlNodeType.Element
                    NodeName = Reader.Name
                Case Xml.XmlNodeType.Text
                    Dim CurrentText As String = Reader.Value

                    Select Case NodeName
                        Case "WidthText".ToLower
                            WidthText = CurrentText
                        Case "Subhead".ToLower
                            Subhead = CurrentText
                        Case "SortField".ToLower
                            SortField = CurrentText
                        Case "SortFieldIsNumeric".ToLower
                            Select Case CurrentText.ToLower
                                Case "false"
                                    SortFieldIsNumeric = False
                                Case Else
                                    SortFieldIsNumeric = True
                            End Select
                        Case "Alignment".ToLower
                            ' Converts the stored integer back to the enum through implicit
                            ' conversion; non-numeric text raises a conversion error.
                            Alignment = CInt(CurrentText)

                        Case "Tag".ToLower
                            Tag = CurrentText
                        Case "TagIsFormatted".ToLower
                            ' Only "false", in any case, clears the flag; any other text sets it.
                            Select Case CurrentText.ToLower
                                Case "false"
                                    TagIsFormatted = False
                                Case Else
                                    TagIsFormatted = True
                            End Select

                        Case Else

                    End Select

                Case Xml.XmlNodeType.EndElement

                    ' Stopping here leaves the reader on the column's end element, so the calling
                    ' block loop continues with the next sibling.
                    If Reader.Name = "TraitViewportDisplayColumn".ToLower Then
                        Exit Do
                    End If
                Case Else

            End Select
        Loop

        Return True

    End Function

End Class
