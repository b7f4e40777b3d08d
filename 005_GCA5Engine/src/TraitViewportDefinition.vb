' Describes which traits a viewport shows: a name, label and description, a criteria string parsed
' into a TagComparisonContainer, a flag that accepts every trait of the matching type, and a
' default ordering. The container's list type also serves as the trait type, and CriteriaMet tests
' a library or character trait against it. Replacing Criteria raises CriteriaChanged, which an
' owning TraitViewport handles to rebuild its lists; the other setters raise nothing. XMLWrite and
' XMLRead save and load these settings as one viewportdefinition element.
Option Strict On
Option Explicit On
Option Compare Binary

Imports System.Xml

<Serializable()> _
Public Class TraitViewportDefinition

    Public Event CriteriaChanged()

    ''' <summary>
    ''' Holds the parsed criteria and supplies the trait type; it is replaced, not edited, whenever
    ''' Criteria is set.
    ''' </summary>
    Private ComparisonContainer As New TagComparisonContainer

    '' Name of the trait viewport
    Private _Name As String = ""

    '' Generic Label for UI elements
    Private _Label As String = ""

    '' Description of the trait viewport
    Private _Description As String = ""

    ''' <summary>
    ''' When true, CriteriaMet accepts any trait of the list type without running the comparison.
    ''' Changing it raises no CriteriaChanged, so an attached viewport keeps its lists until another
    ''' change rebuilds them.
    ''' </summary>
    Private _UseEntireList As Boolean = False

    '' Trait to order by
    Private _DefaultOrderBy As String = ""


    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return _Label
        End Get
        Set(ByVal value As String)
            _Label = value
        End Set
    End Property


    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property UseEntireList() As Boolean
        Get
            Return _UseEntireList
        End Get
        Set(ByVal value As Boolean)
            _UseEntireList = value
        End Set
    End Property

    '' Parsable criteria string that can be run through a comparison function which
    '' will add to or remove from the container.
    Public Property Criteria() As String
        Get
            Return ComparisonContainer.ToString
        End Get
        Set(ByVal value As String)
            ' The string is parsed before listeners are notified, so handlers already see the new
            ' list type and comparisons.
            ComparisonContainer = New TagComparisonContainer(value)
            RaiseEvent CriteriaChanged()
        End Set
    End Property

    Public Function CriteriaBBCode() As String
        Return ComparisonContainer.ToBBCodeString
    End Function

    Public Function CriteriaNoTraits() As String
        Return ComparisonContainer.ToStringNoTraits
    End Function

    Public Function CriteriaBBCodeNoTraits() As String
        Return ComparisonContainer.ToBBCodeStringNoTraits
    End Function


    '' Grab the type of traits stored in this category
    Public ReadOnly Property ListType() As TraitTypes
        Get
            Return ComparisonContainer.ListType
        End Get
    End Property

    '' To resolve alternate naming convention
    Public ReadOnly Property TraitType() As TraitTypes
        Get
            Return ComparisonContainer.ListType
        End Get
    End Property

    Public ReadOnly Property Comparer() As String
        Get
            Return ComparisonContainer.ToString
        End Get
    End Property

    Public Property DefaultOrderBy() As String
        Get
            Return _DefaultOrderBy
        End Get
        Set(ByVal value As String)
            _DefaultOrderBy = value
        End Set
    End Property


    Public Function CollectionKey() As String
        ' Lowercase name, so two definitions whose names differ only in case share a key.
        Return Name.ToLower
    End Function

    ''' <summary>
    ''' The type is checked first, so a trait of another type fails even when UseEntireList is set.
    ''' </summary>
    Public Function CriteriaMet(ByVal Trait As SystemTrait) As Boolean

        'If the item is of the right type
        If Trait.ItemType = ComparisonContainer.ListType Then
            If UseEntireList Then Return True

            'Then process it
            Return ComparisonContainer.ComparisonIsTrue(Trait)

        Else        'if the item has the wrong type
            Return False
        End If

    End Function

    Public Function CriteriaMet(ByVal Trait As GCATrait) As Boolean

        'If the item is of the right type
        If Trait.ItemType = ComparisonContainer.ListType Then
            If UseEntireList Then Return True

            'Then process it
            Return ComparisonContainer.ComparisonIsTrue(Trait)

        Else        'if the item has the wrong type
            Return False
        End If

    End Function

    Public Sub CopyTo(ByVal Target As TraitViewportDefinition)
        Target.Name = Name
        Target.Label = Label
        Target.Description = Description
        Target.UseEntireList = UseEntireList
        ' Setting Criteria on the target reparses the string and raises the target's
        ' CriteriaChanged, rebuilding any viewport that already holds the target.
        Target.Criteria = Criteria
        Target.DefaultOrderBy = DefaultOrderBy
    End Sub

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("viewportdefinition")

        Writer.WriteElementString("name", Name)

        Writer.WriteElementString("label", Label)

        Writer.WriteElementString("description", Description)

        Writer.WriteElementString("criteria", Criteria)

        ' Boolean.ToString writes True or False, which XMLRead reads back through its
        ' case-insensitive check.
        Writer.WriteElementString("useentirelist", UseEntireList.ToString)

        Writer.WriteElementString("defaultorderby", DefaultOrderBy)

        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads from the reader's current position up to the closing viewportdefinition tag, assigning
    ''' each text value to the property named by the most recent start element; unknown element
    ''' names are ignored.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim CurrentTag As String = ""

        Dim CurrentValue As String

        'While there are elements left in the element to be read
        While Reader.Read
            With Reader
                Select Case .NodeType
                    Case XmlNodeType.Element
                        CurrentTag = .Name
                    ' An element with no text yields no text node, so its property keeps its
                    ' previous value.
                    Case XmlNodeType.Text
                        CurrentValue = .Value
                        ' Tag names compare case-sensitively under Option Compare Binary.
                        Select Case CurrentTag

                            Case "name"
                                Name = CurrentValue

                            Case "label"
                                Label = CurrentValue

                            Case "description"
                                Description = CurrentValue

                            Case "criteria"
                                Criteria = CurrentValue

                            Case "useentirelist"
                                ' Any value other than false, in any letter case, turns the flag
                                ' on.
                                Select Case CurrentValue.ToLower
                                    Case "false"
                                        UseEntireList = False
                                    Case Else
                                        UseEntireList = True
                                End Select

                            Case "defaultorderby"
                                DefaultOrderBy = CurrentValue

                        End Select
                    Case XmlNodeType.EndElement
                        If .Name = "viewportdefinition" Then Exit While
                End Select
            End With
        End While
        ' Returns True whether or not the closing tag was reached.
        Return True
    End Function

End Class
