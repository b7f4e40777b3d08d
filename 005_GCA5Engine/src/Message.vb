' Holds a caption and text pair, builds a key from both, copies them to another Message, and reads
' and writes them as the caption and text children of a "message" XML element.
Imports System.Xml

<Serializable()> Public Class Message

    Property Caption As String = "A Message"
    Property Text As String = ""

    Public Function CollectionKey() As String
        ' Caption and text are joined with no separator, so caption "ab" with text "c" gives the
        ' same key "abc" as caption "a" with text "bc".
        Return Caption & Text

    End Function

    Public Sub CopyTo(Target As Message)

        Target.Caption = Caption
        Target.Text = Text

    End Sub

    'Read -------------------------------------------------------------------------------------------------

    Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim curElementName As String = ""
        Dim curValue As String

        'Fill the Message object from the file
        While Reader.Read()
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    curElementName = Reader.Name
                Case XmlNodeType.Text
                    curValue = Reader.Value
                    ' Other element names are ignored, and missing elements keep their current
                    ' values, for example the default caption "A Message".
                    Select Case curElementName
                        Case Is = "caption"
                            Me.Caption = curValue
                        Case Is = "text"
                            Me.Text = curValue
                        Case Else
                    End Select

                Case XmlNodeType.EndElement
                    ' The loop ends at the closing message tag so the caller can continue reading
                    ' after it.
                    If Reader.Name = "message" Then Exit While
                Case Else
            End Select
        End While

        Return True
    End Function

    'Write -------------------------------------------------------------------------------------------------

    Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("message")

        Writer.WriteElementString("caption", Caption)
        Writer.WriteElementString("text", Text)

        Writer.WriteEndElement()

    End Sub

End Class
