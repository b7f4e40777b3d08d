' Holds one character log record and copies it or moves it to and from a "logentry" XML element.
' The record has an entry date, a campaign date, a caption, points, money, a flag and notes. New
' and Clear both reset every field through InitializeData, which stamps today's date as short-date
' text; DateMedium and SortDate parse that text again. XMLRead overwrites only the fields whose
' elements it finds, so absent elements leave earlier values in place.
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO

<Serializable()> Public Class LogEntry

    ''' <summary>
    ''' The entry date is kept as text, not as a Date, so any string set through EntryDate or
    ''' XMLRead is stored as is.
    ''' </summary>
    Private pEntryDate As String = ""

    Property CampaignDate As String = ""
    Property Caption As String = ""
    Property CharPoints As Double = 0
    Property CharMoney As Double = 0

    Property EntryDate As String
        Get
            Return pEntryDate
        End Get
        Set(ByVal value As String)
            pEntryDate = value
        End Set
    End Property
    Property Flag As Integer = 0
    Property Notes As String = ""

    Public Sub New()
        InitializeData()
    End Sub

    Sub Clear()
        InitializeData()
    End Sub

    Private Sub InitializeData()
        ' The short-date form depends on the current culture, and so does the later parsing in
        ' DateMedium and SortDate.
        pEntryDate = FormatDateTime(Date.Today, DateFormat.ShortDate)
        Flag = 0
        Caption = ""
        CampaignDate = ""
        CharPoints = 0
        CharMoney = 0
        Notes = ""

    End Sub

    Function DateMedium() As String
        ' The string is converted to a Date before formatting, so an entry date that cannot be
        ' parsed raises an exception.
        Return FormatDateTime(pEntryDate, DateFormat.LongDate)

    End Function

    Function SortDate() As String
        ' The "u" pattern puts year before month and day, so comparing the returned strings orders
        ' entries by date.
        Return Format(CDate(pEntryDate), "u")

    End Function

    Sub CopyTo(ByVal TargetCopy As LogEntry)

        ' Flag is copied here, but the XML methods never read or write it, so it does not survive
        ' a save and reload.
        TargetCopy.EntryDate = EntryDate
        TargetCopy.Flag = Flag
        TargetCopy.Caption = Caption
        TargetCopy.CampaignDate = CampaignDate
        TargetCopy.CharPoints = CharPoints
        TargetCopy.CharMoney = CharMoney
        TargetCopy.Notes = Notes

    End Sub

    'Read -------------------------------------------------------------------------------------------------


    Function XMLRead(ByVal Reader As XmlReader) As Boolean
        Dim curElementName As String = ""
        Dim curValue As String

        'Fill the LogEntry object from the file
        While Reader.Read()
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    curElementName = Reader.Name
                Case XmlNodeType.Text
                    curValue = Reader.Value
                    Select Case curElementName
                        Case Is = "entrydate"
                            Me.EntryDate = curValue
                        Case Is = "campaigndate"
                            Me.CampaignDate = curValue
                        Case Is = "charpoints"
                            ' Val takes the leading number of the text, so a non-numeric value
                            ' gives 0.
                            Me.CharPoints = Val(curValue)
                        Case Is = "charmoney"
                            Me.CharMoney = Val(curValue)
                        Case Is = "caption"
                            Me.Caption = curValue
                        Case Is = "notes"
                            Me.Notes = curValue
                        Case Else
                    End Select


                Case XmlNodeType.EndElement
                    ' Stopping at the closing logentry tag leaves the caller's reader on the next
                    ' sibling.
                    If Reader.Name = "logentry" Then Exit While
                Case Else
            End Select
        End While

        Return True
    End Function

    'Write ------------------------------------------------------------------------------------------------------------------------------------------------------

    Sub XMLWrite(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("logentry")

        Writer.WriteElementString("entrydate", EntryDate)
        Writer.WriteElementString("campaigndate", CampaignDate)
        Writer.WriteElementString("charpoints", OutNumberShorter(CharPoints))
        Writer.WriteElementString("charmoney", OutNumberShorter(CharMoney))
        Writer.WriteElementString("caption", Caption)
        Writer.WriteElementString("notes", Notes)

        Writer.WriteEndElement()
    End Sub

End Class
