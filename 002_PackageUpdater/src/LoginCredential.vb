''' <summary>
''' Holds one site's login and round-trips it through XML as a logincredential element whose
''' children are named sitename, user and password. XMLWrite emits that block and XMLRead fills the
''' properties back from a reader, so both must keep the same lowercase names.
''' </summary>
Public Class LoginCredential
    Public Const XMLBlockTag As String = "logincredential"
    Public Property SiteName As String = ""
    Public Property User As String = ""
    Public Property Password As String = ""

    Public Function CollectionKey() As String
        ' Lowercasing means "MySite" and "mysite" give the same key.
        Return Me.SiteName.ToLower
    End Function

    Public Sub XMLWrite(ByVal Writer As Xml.XmlWriter)

        Writer.WriteStartElement(XMLBlockTag)
        Writer.WriteElementString("SiteName".ToLower, Me.SiteName)
        Writer.WriteElementString("User".ToLower, Me.User)
        Writer.WriteElementString("Password".ToLower, Me.Password)
        Writer.WriteEndElement()

    End Sub

    Public Function XMLRead(ByVal reader As Xml.XmlReader) As Boolean

        Dim DestinationVariableName As String = ""

        ' Each text node goes to the property named by the most recent element start, and text
        ' under any other element is dropped; reading stops at the closing logincredential tag or
        ' at the end of input.
        While reader.Read()
            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element
                    DestinationVariableName = reader.Name
                Case Xml.XmlNodeType.Text
                    Dim text As String = reader.Value()
                    Select Case DestinationVariableName
                        Case "SiteName".ToLower
                            Me.SiteName = text
                        Case "User".ToLower
                            Me.User = text
                        Case "Password".ToLower
                            Me.Password = text
                    End Select
                Case Xml.XmlNodeType.EndElement
                    If reader.Name = XMLBlockTag Then
                        Exit While
                    End If
            End Select
        End While

        ' Returns True whether or not any field was found.
        Return True
    End Function

End Class
