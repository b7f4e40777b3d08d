Imports System.Xml

''' <summary>
''' The image drawn for one body type ([BodyImages] data file block); one per body type.
''' </summary>
<Serializable()> Public Class BodyImage
    Public Property BodyType As String = ""
    Public Property FileName As String = ""

    ReadOnly Property CollectionKey() As String
        Get
            Return BodyType.ToLower
        End Get
    End Property

    ''' <summary>
    ''' FileName with the image folders shortened to their placeholders.
    ''' </summary>
    ReadOnly Property ShortFilename() As String
        Get
            Return ReturnFileNameWithShorterPath(DFTypes.fImage, FileName)
        End Get
    End Property
End Class

''' <summary>
''' One row of the basic damage table: thrust and swing dice and adds up to strength ST. The
''' last row's values may be formulas using "st:".
''' </summary>
<Serializable()> Public Class BasicDamage
    Public Property ST As Integer = 0
    Public Property THBase As String = "0"
    Public Property THAdd As String = "0"
    Public Property SWBase As String = "0"
    Public Property SWAdd As String = "0"

    Public Sub CopyTo(ByVal Target As BasicDamage)
        Target.ST = ST
        Target.THBase = THBase
        Target.THAdd = THAdd
        Target.SWBase = SWBase
        Target.SWAdd = SWAdd
    End Sub

    ''' <summary>
    ''' Reads up to the closing "basicdamage" tag.
    ''' </summary>
    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim CurrentTag As String = ""
        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    CurrentTag = Reader.Name
                Case XmlNodeType.Text
                    Select Case CurrentTag
                        Case "st" : ST = CInt(Val(Reader.Value))
                        Case "thbase" : THBase = Reader.Value
                        Case "thadd" : THAdd = Reader.Value
                        Case "swbase" : SWBase = Reader.Value
                        Case "swadd" : SWAdd = Reader.Value
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = "basicdamage" Then Exit Do
            End Select
        Loop
        Return True
    End Function

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("basicdamage")
        Writer.WriteElementString("st", CStr(ST))
        Writer.WriteElementString("thbase", THBase)
        Writer.WriteElementString("thadd", THAdd)
        Writer.WriteElementString("swbase", SWBase)
        Writer.WriteElementString("swadd", SWAdd)
        Writer.WriteEndElement()
    End Sub
End Class

''' <summary>
''' Converts a value from one unit to another: Conversion is appended to the number and
''' evaluated, for example "*2.5".
''' </summary>
<Serializable()> Public Class UnitValueConversion
    Public Property SourceUnit As String = ""
    Public Property DestinationUnit As String = ""
    Public Property Conversion As String = ""
    Public Property IsDistance As Boolean = False
    Public Property IsVolume As Boolean = False
    Public Property IsWeight As Boolean = False

    ReadOnly Property CollectionKey() As String
        Get
            Return UnitConverterKey(SourceUnit, DestinationUnit)
        End Get
    End Property
End Class

''' <summary>
''' A program that opens a kind of document (launchcodes.xml "launcher" element), keyed by the
''' program's name.
''' </summary>
<Serializable()> Public Class LauncherRef
    Public Property Name As String = ""
    Public Property Program As String = ""
    Public Property Arguments As String = ""

    Public Function DictionaryKey() As String
        Return Program.ToLower
    End Function

    Public Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim LabelName As String = ""
        While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    LabelName = Reader.Name.ToLower
                Case XmlNodeType.Text
                    Select Case LabelName
                        Case "name" : Name = Reader.Value
                        Case "program" : Program = Reader.Value
                        Case "arguments" : Arguments = Reader.Value
                    End Select
                Case XmlNodeType.EndElement
                    If Reader.Name = "launcher" Then Exit While
            End Select
        End While
        Return Program <> ""
    End Function

    Public Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("launcher")
        Writer.WriteElementString("name", Name)
        Writer.WriteElementString("program", Program)
        If Arguments <> "" Then Writer.WriteElementString("arguments", Arguments)
        Writer.WriteEndElement()
    End Sub

    Public Sub CopyTo(ByVal Target As LauncherRef)
        Target.Name = Name
        Target.Program = Program
        Target.Arguments = Arguments
    End Sub
End Class

''' <summary>
''' A variable of a trait or modifier (vars() tag): its formula and last solved value.
''' </summary>
<Serializable()> Public Class Variable
    Public Property Name As String = ""
    Public Property Value As String = ""
    Public Property SolvedValue As String = ""

    ReadOnly Property CollectionKey() As String
        Get
            Return Name.ToLower
        End Get
    End Property

    Public Sub CopyTo(ByVal Target As Variable)
        Target.Name = Name
        Target.Value = Value
        Target.SolvedValue = SolvedValue
    End Sub
End Class

''' <summary>
''' One open #IF block while a data file is read.
''' </summary>
Public Class IfBlockTracker
    Public Property BlockText As String = ""
    Public Property BlockIsTrue As Boolean = False
    Public Property AlreadyHadTrueBlock As Boolean = False
    Public Property SkippingTo As SkippingToWhat = SkippingToWhat.NextElse
End Class

''' <summary>
''' A data file loaded into a library, by its full path.
''' </summary>
Public Class BookFile
    Public Property FileNameAndFullyQualifiedPath As String = ""

    ReadOnly Property FileName() As String
        Get
            Dim FileOnly As String = "", PathOnly As String = ""
            ReturnFileNameAndPath(FileNameAndFullyQualifiedPath, FileOnly, PathOnly)
            Return FileOnly
        End Get
    End Property
End Class

Public Delegate Sub LibraryFileNotFoundEventHandler(ByVal Sender As GCALibrary, ByVal FileNeeded As FileNeededOptions)
Public Delegate Sub BookFileNotFoundEventHandler(ByVal Sender As GCALibrary, ByVal FileNeeded As FileNeededOptions)
