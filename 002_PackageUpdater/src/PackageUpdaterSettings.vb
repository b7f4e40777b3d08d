Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' Holds the updater's own switches and the saved login credentials. They are written and read back
''' as one projectupdatersettings element.
''' </summary>
Public Class PackageUpdaterSettings
    '
    ' This class contains settings for the PackageUpdater Application.
    '
    ' Module Settings
    ' DoNotSaveCredentials  ' Many times customers have different project folders with different credentials so never save any.
    ' ShowPassword -- A setting to enable or disable showing passwords in plain text.


    Public Const XMLBlockTag As String = "projectupdatersettings"


    Public Property DoNotSaveCredentials As Boolean = False
    Public Property ShowPassword As Boolean = False

    Public AllCredentials As New Collection

    Public Sub ClearData()
        AllCredentials.Clear()
    End Sub

    Public Function FileLoad(ByVal FileToOpen As String) As Boolean
        '
        ' FileLoad
        '
        ClearData()
        ' Credentials are cleared before the existence check, so a missing file leaves the
        ' collection empty and returns False.
        If Not My.Computer.FileSystem.FileExists(FileToOpen) Then
            Notify("The file '" & FileToOpen & "' was not found.", Priority.None, True)
            Return False
        End If

        ' Create the XmlSchemaSet class.
        Dim sc As New XmlSchemaSet()
        Dim xin As XmlSchema = New XmlSchema

        Dim Reader As XmlReader = XmlReader.Create(FileToOpen)
        Reader.Close()

        ' Create the XmlReaderSettings object.
        Dim settings As New XmlReaderSettings()

        ' Set the validation settings.
        settings.Schemas = sc
        settings.ValidationType = ValidationType.None

        ' Parse the file.
        Try
            ' Parse errors are shown in a message box and in the log, and return False. Anything
            ' read before the error stays loaded.
            Using Reader2 As XmlReader = XmlReader.Create(FileToOpen, settings)
                XMLRead(Reader2)
            End Using
        Catch e As XmlSchemaException
            MsgBox("FileLoad: XMLSchemaException: " & Err.Number & ": " & e.Message & vbCrLf & " Line: " & e.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace)
            Notify("FileLoad: XMLSchemaException: " & Err.Number & ": " & e.Message & vbCrLf & " Line: " & e.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace, Priority.None, True)
            Return False
        Catch e As XmlException
            MsgBox("FileLoad: XML.Exception: " & Err.Number & ": " & e.Message & vbCrLf & " Line: " & e.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace)
            Notify("FileLoad: XML.Exception: " & Err.Number & ": " & e.Message & vbCrLf & " Line: " & e.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace, Priority.None, True)
            Return False
        Catch e As Exception
            MsgBox("FileLoad: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace)
            Notify("FileLoad: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace, Priority.None, True)
            Return False
        End Try
        Return True

    End Function

    Public Function FileSave(ByVal FileNameWithPath As String, Optional ByVal IsARetry As Boolean = False) As Boolean
        '
        ' FileSave
        '
        Dim XWSettings As New XmlWriterSettings
        XWSettings.Indent = True
        If Not IsARetry Then
            Notify("Saving file: ", Priority.Blue, False)
            Notify(FileNameWithPath, Priority.None, True)
        End If

        Try
            Using Writer As XmlWriter = XmlWriter.Create(FileNameWithPath, XWSettings)
                XMLWrite(Writer)
                Writer.Flush()
            End Using
        Catch e As IO.IOException
            If Err.Number = 57 Then ' Device IO Error: Usually caused by already being open in excel.
                If IsARetry Then '  your already a retry so just show one dot.
                    Notify(".", Priority.Orange, False)
                Else
                    Notify("Please wait...", Priority.Orange, False)
                End If
                NotifyRefresh()
                ' The retry passes IsARetry, so the 'Saving file' header is not repeated; an error 57
                ' on the retry adds a dot and is reported.
                If Not IsARetry Then Return FileSave(FileNameWithPath, True)
                Notify("Error saving: " & Err.Number & ": " & e.Message, Priority.Red, True)
                Return False
            Else
                Notify("Error saving: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace, Priority.Red, True)
                Return False
            End If

        Catch e As Exception
            Notify("Error saving: " & Err.Number & ": " & e.Message & vbCrLf & "Stack Trace: " & vbCrLf & e.StackTrace, Priority.Red, True)
            Return False
        End Try

        Notify("Saved.", Priority.Green, True)

        Return True
    End Function
    '


    '
    Public Sub XMLWrite(Writer As XmlWriter)
        Writer.WriteStartElement(XMLBlockTag)
        ' Element names are lower-cased to match the Select cases in XMLRead. Boolean.ToString
        ' writes True or False, which the implicit conversion on reading accepts.
        Writer.WriteElementString("DoNotSaveCredentials".ToLower, DoNotSaveCredentials.ToString)
        Writer.WriteElementString("ShowPassword".ToLower, ShowPassword.ToString)

        ' Every item in AllCredentials must be a LoginCredential, or the loop throws
        ' InvalidCastException.
        For Each Login As LoginCredential In AllCredentials
            Login.XMLWrite(Writer)
        Next
        Writer.WriteEndElement() '  XML Block
    End Sub
    Public Function XMLRead(reader As XmlReader) As Boolean
        ' Declare local variables to use within the XmlReader.
        Dim Element As String = ""

        While reader.Read()
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    ' The node is an element.
                    ' Content located within each Element node is stored within XmlReader.Value.
                    ' Storing this data in a temporary string avoids having XmlReader.Value overwritten by new ReadString calls.
                    Dim n As String = reader.Name
                    If n = "logincredential" Then
                        Dim LC As New LoginCredential
                        LC.XMLRead(reader)
                        ' Collection.Add throws on a duplicate CollectionKey. That exception ends
                        ' the parse and is reported by FileLoad.
                        AllCredentials.Add(LC, LC.CollectionKey)
                    Else
                        ' Remembers the last start tag so the following text node is assigned to
                        ' it. Text of any element not listed below is ignored.
                        Element = reader.Name
                    End If
                Case XmlNodeType.Text
                    ' The node is a text node.
                    Dim value As String = reader.Value
                    ' Now that the Value has been extracted, use conditional statements to determine the name of the temporary variable that stores it.
                    Select Case Element
                        Case "DoNotSaveCredentials".ToLower
                            ' This is an implicit String to Boolean conversion. Text that is not a
                            ' boolean value throws and ends the load.
                            DoNotSaveCredentials = value
                        Case "ShowPassword".ToLower
                            ShowPassword = value
                    End Select

                ' Reading stops at the closing projectupdatersettings tag, so the reader is left
                ' just after this block. The name comparison is case-sensitive.
                Case XmlNodeType.EndElement
                    ' An EndElement node indicates that the end of a closing tag has been reached.
                    If reader.Name = XMLBlockTag Then Exit While
            End Select
        End While
        Return True
    End Function

End Class
