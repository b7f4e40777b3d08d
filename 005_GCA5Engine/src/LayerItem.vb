' Pairs one trait of the owning character with three layering flags and a footnote symbol, and
' moves them to and from a "layeritem" XML element. XMLRead first finds the trait in the owning
' character's Items collection using the element's idkey attribute, so that trait must already be
' loaded on the character. Only after that does it read the child flags. XMLWrite emits the same
' idkey and the flag elements, writing -1 for True and 0 for False.
Imports System.IO
Imports System.Xml

<Serializable()> _
Public Class LayerItem

    Property Item As GCATrait = New GCATrait
    Property IsInnate As Boolean = False
    Property CountAsLayer As Boolean = True
    Property IsFlexible As Boolean = False
    ''' <summary>
    ''' Neither XML method reads or writes FootnoteSymbol, so it keeps its single-space default
    ''' after a load.
    ''' </summary>
    Property FootnoteSymbol As String = " "

    'Read -------------------------------------------------------------------------------------------------
    Function XMLRead(ByVal Reader As XmlReader, ByVal MyOwner As GCACharacter) As Boolean
        Dim curElementName As String = ""
        Dim curValue As String
        Dim key As String
        Dim LayerItemTrait As GCATrait
        'Find the Trait on the owning character - we demand the idkey attribute in the file
        key = Reader.GetAttribute("idkey")
        ' The lookup key is the attribute value with "k" in front, so idkey "123" is looked up as
        ' "k123"; a missing attribute gives a key of just "k".
        key = "k" & key
        LayerItemTrait = MyOwner.Items.Item(key)
        If LayerItemTrait IsNot Nothing Then
            Item = LayerItemTrait
        Else
            ' On an unknown key the method returns before any child node is read. Item keeps its
            ' previous value and the reader is left on the layeritem start element.
            Return False
        End If
        Reader.MoveToElement()

        'Otherwise, fill the rest of the LayerItem object from the file
        While Reader.Read()
            ' An Element node only records its name, and the Text node after it supplies the
            ' value. An empty element such as <isinnate/> has no Text node, so that flag keeps its
            ' current value.
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    curElementName = Reader.Name
                Case XmlNodeType.Text
                    curValue = Reader.Value
                    Select Case curElementName
                        ' itemname is written by XMLWrite but ignored here, because the trait
                        ' always comes from idkey.
                        Case Is = "itemname" 'Backwards compatibility
                        Case Is = "isinnate"
                            ' Any text other than "0" sets the flag, so the "-1" that XMLWrite
                            ' writes reads back as True.
                            If (curValue = "0") Then
                                IsInnate = False
                            Else
                                IsInnate = True
                            End If
                        Case Is = "countaslayer"
                            If (curValue = "0") Then
                                CountAsLayer = False
                            Else
                                CountAsLayer = True
                            End If
                        Case Is = "isflexible"
                            If (curValue = "0") Then
                                IsFlexible = False
                            Else
                                IsFlexible = True
                            End If

                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    ' Stopping at the closing layeritem tag lets the caller continue with the next
                    ' sibling instead of consuming the rest of the document.
                    If Reader.Name = "layeritem" Then Exit While
                Case Else
            End Select
        End While

        Return True
    End Function

    'Write --------------------------------------------------------------------------------------------

    Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("layeritem")
        Writer.WriteAttributeString("idkey", Item.IDKey)
        Writer.WriteElementString("itemname", Item.DisplayName) 'For backwards compatibility
        If (IsInnate = True) Then
            Writer.WriteElementString("isinnate", "-1")
        Else
            Writer.WriteElementString("isinnate", "0")
        End If
        If (CountAsLayer = True) Then
            Writer.WriteElementString("countaslayer", "-1")
        Else
            Writer.WriteElementString("countaslayer", "0")
        End If
        If (IsFlexible = True) Then
            Writer.WriteElementString("isflexible", "-1")
        Else
            Writer.WriteElementString("isflexible", "0")
        End If
        Writer.WriteEndElement()
    End Sub

End Class
