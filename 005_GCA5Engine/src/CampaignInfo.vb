' Keeps a campaign's settings (name, base points, disadvantage and quirk limits, base tech level)
' together with a log of LogEntry items and running point and money totals. Calculate sums the log
' into the logged values and adds the "other" amounts to form the totals, and the setters for base
' points, logged and other points, and logged and other money all call it, so Log must exist
' before any of them run. Initial values come from LibrarySettings through InitializeData, used by
' both the constructor and Clear. XMLWrite and XMLRead round-trip a campaign element, and XMLRead
' stores straight into the backing fields, so totals are taken from the file as written.
Imports System.Xml

<Serializable()>
Public Class CampaignInfo

#Region " Members "

  Private pName As String = ""
  Private pBasePoints As Double = 0
  Private pDisadLimit As Double = 0
  Private pQuirkLimit As Double = 0
  Private pBaseTL As String = ""
  Private pHasDisadLimit As Boolean = True
  Private pHasQuirkLimit As Boolean = True

  Private pLoggedPoints As Double = 0
  Private pOtherPoints As Double = 0
  Private pTotalPoints As Double = 0

  Private pLoggedMoney As Double = 0
  Private pOtherMoney As Double = 0
  Private pTotalMoney As Double = 0

#End Region

  ''' <summary>
  ''' A 1-based VB Collection; Calculate and XMLWrite cast each item to LogEntry, so anything else
  ''' added here makes them throw.
  ''' </summary>
  Public Log As Collection

  Public Property Name As String
    Get
      Name = pName
    End Get
    Set(value As String)
      pName = value
    End Set
  End Property

  Public Property BasePoints As Double
    Get
      BasePoints = pBasePoints
    End Get

    Set(value As Double)
      pBasePoints = value
      ' Calculate does not use base points, but the call keeps the totals current whenever this is
      ' set.
      Calculate()
    End Set
  End Property

  Public Property DisadLimit As Double
    Get
      DisadLimit = pDisadLimit
    End Get
    Set(value As Double)
      pDisadLimit = value
    End Set
  End Property

  Public Property QuirkLimit As Double
    Get
      QuirkLimit = pQuirkLimit
    End Get
    Set(value As Double)
      pQuirkLimit = value
    End Set
  End Property

  Public Property BaseTL As String
    Get
      BaseTL = pBaseTL
    End Get
    Set(value As String)
      pBaseTL = value
    End Set
  End Property

  Public Property LoggedPoints As Double
    Get
      LoggedPoints = pLoggedPoints
    End Get
    Set(value As Double)
      pLoggedPoints = value
      ' Calculate overwrites pLoggedPoints with the sum of the log, so a value set here survives
      ' only if it already matches: setting 50 when the entries total 30 leaves 30.
      Calculate()
    End Set
  End Property

  Public Property OtherPoints As Double
    Get
      OtherPoints = pOtherPoints
    End Get
    Set(value As Double)
      pOtherPoints = value
      Calculate()
    End Set
  End Property

  Public Property TotalPoints As Double
    Get
      TotalPoints = pTotalPoints
    End Get
    Set(value As Double)
      ' No Calculate here, so this value stands only until the next recalculation replaces it with
      ' other plus logged.
      pTotalPoints = value
    End Set
  End Property

  Public Property HasDisadLimit As Boolean
    Get
      HasDisadLimit = pHasDisadLimit
    End Get
    Set(value As Boolean)
      pHasDisadLimit = value
    End Set
  End Property

  Public Property HasQuirkLimit As Boolean
    Get
      HasQuirkLimit = pHasQuirkLimit
    End Get
    Set(value As Boolean)
      pHasQuirkLimit = value
    End Set
  End Property


  Public Property LoggedMoney As Double
    Get
      LoggedMoney = pLoggedMoney
    End Get
    Set(value As Double)
      pLoggedMoney = value
      ' As with LoggedPoints, Calculate replaces this with the sum of CharMoney over the log.
      Calculate()
    End Set
  End Property

  Public Property OtherMoney As Double
    Get
      OtherMoney = pOtherMoney
    End Get
    Set(value As Double)
      pOtherMoney = value
      Calculate()
    End Set
  End Property

  Public Property TotalMoney As Double
    Get
      TotalMoney = pTotalMoney
    End Get
    Set(value As Double)
      pTotalMoney = value
    End Set
  End Property

  Public Sub New(UserSettings As LibrarySettings)

    ' Sets Log as well as the fields, which the recalculating setters depend on.
    InitializeData(UserSettings)

  End Sub

  ''' <summary>
  ''' Worked example: entries with CharPoints 10 and 15 and OtherPoints 5 give LoggedPoints 25 and
  ''' TotalPoints 30; money is summed the same way from CharMoney and OtherMoney.
  ''' </summary>
  Public Sub Calculate()

    'recalculates the log points and all totals

    Dim e As LogEntry
    Dim index As Long
    Dim newpoints As Double = 0
    Dim newmoney As Double = 0

    ' An empty log skips the loop, leaving logged values at zero and totals equal to the other
    ' amounts.
    For index = 1 To Log.Count
      e = CType(Log(index), Global.GCA5Engine.LogEntry)
      newpoints = newpoints + e.CharPoints
      newmoney = newmoney + e.CharMoney
    Next index

    pLoggedPoints = newpoints
    pTotalPoints = pOtherPoints + pLoggedPoints
    pLoggedMoney = newmoney
    pTotalMoney = pOtherMoney + pLoggedMoney

  End Sub

  ''' <summary>
  ''' Goes back to the library defaults and throws away the log by giving it a new Collection.
  ''' </summary>
  Public Sub Clear(UserSettings As LibrarySettings)
    InitializeData(UserSettings)
  End Sub

  Private Sub InitializeData(UserSettings As LibrarySettings)

    pName = UserSettings.CampaignName
    pBasePoints = UserSettings.BasePoints
    pDisadLimit = UserSettings.DisadLimit
    pQuirkLimit = UserSettings.QuirkLimit
    pBaseTL = UserSettings.DefaultTL
    ' Set through the properties rather than the fields, which has the same effect since those
    ' setters only store the value.
    HasDisadLimit = UserSettings.HasDisadLimit
    HasQuirkLimit = UserSettings.HasQuirkLimit

    pLoggedPoints = 0
    pOtherPoints = 0
    pTotalPoints = 0

    pLoggedMoney = 0
    pOtherMoney = 0
    pTotalMoney = 0

    Log = New Collection

  End Sub

  ''' <summary>
  ''' Each property assignment on the target runs its own Calculate against the target's existing
  ''' log, so the target's Log must already exist, and the interim totals are fixed by the Calculate
  ''' at the end.
  ''' </summary>
  Public Sub CopyTo(ByVal TargetCopy As CampaignInfo)

    TargetCopy.Name = Name
    TargetCopy.BasePoints = BasePoints
    TargetCopy.DisadLimit = DisadLimit
    TargetCopy.QuirkLimit = QuirkLimit
    TargetCopy.BaseTL = BaseTL
    TargetCopy.HasDisadLimit = HasDisadLimit
    TargetCopy.HasQuirkLimit = HasQuirkLimit

    TargetCopy.LoggedPoints = LoggedPoints
    TargetCopy.OtherPoints = OtherPoints
    TargetCopy.TotalPoints = TotalPoints

    TargetCopy.LoggedMoney = LoggedMoney
    TargetCopy.OtherMoney = OtherMoney
    TargetCopy.TotalMoney = TotalMoney

    TargetCopy.Log = New Collection

    Dim entry As LogEntry
    Dim newentry As LogEntry

    ' Every entry is copied into a new LogEntry, so the two campaigns do not share log items.
    For Each entry In Log
      newentry = New LogEntry
      entry.CopyTo(newentry)
      TargetCopy.Log.Add(newentry)
    Next entry

    ' Recomputes the target's totals from the copied log, replacing whatever the assignments above
    ' left behind.
    TargetCopy.Calculate()


  End Sub

  ''' <summary>
  ''' Tracks the most recent start tag and dispatches each text node on it; the loop ends at the
  ''' closing campaign tag or at the end of the stream, and True is always returned.
  ''' </summary>
  Public Function XMLRead(ByVal Reader As XmlReader) As Boolean

    ' this reads in the XML for the campaign
    ' This begins with the element after the <campaign>
    ' and it ends when it reads in the closing </campaign>

    Dim currentElement As String = ""
    Dim textData As String = ""

    While (Reader.Read)

      Select Case Reader.NodeType

        Case XmlNodeType.Element
          Select Case Reader.Name
            Case "logentries"
              ' The log block is handed off whole; currentElement is left as it was.
              XMLReadLogEntriesBlock(Reader)
            Case Else
              currentElement = Reader.Name
          End Select

        Case XmlNodeType.Text
          textData = Reader.Value
          Select Case currentElement
            Case "name"
              Name = textData
            Case "basetl"
              BaseTL = textData

            Case "basepoints"
              ' Val reads the leading numeric part of the text, so "12.5" gives 12.5 and text with
              ' no leading digits gives 0.
              pBasePoints = Val(textData)
            Case "disadlimit"
              pDisadLimit = Val(textData)
            Case "quirklimit"
              pQuirkLimit = Val(textData)
            Case "hasdisadlimit"
              ' Only the exact text "0" means false; "-1", as XMLWrite writes, or any other text
              ' means true.
              If textData = "0" Then
                pHasDisadLimit = False
              Else
                pHasDisadLimit = True
              End If
            Case "hasquirklimit"
              If textData = "0" Then
                pHasQuirkLimit = False
              Else
                pHasQuirkLimit = True
              End If
            Case "loggedpoints"
              pLoggedPoints = Val(textData)
            Case "otherpoints"
              pOtherPoints = Val(textData)
            Case "totalpoints"
              ' Stored as read, with no Calculate, so a file whose totals disagree with its log
              ' keeps those totals until something recalculates.
              pTotalPoints = Val(textData)
            Case "loggedmoney"
              pLoggedMoney = Val(textData)
            Case "othermoney"
              pOtherMoney = Val(textData)
            Case "totalmoney"
              pTotalMoney = Val(textData)

          End Select

        Case XmlNodeType.EndElement
          If Reader.Name = "campaign" Then Exit While

      End Select

    End While

    Return True

  End Function

  ''' <summary>
  ''' Reads the child logentry elements until the closing logentries tag, adding each to Log.
  ''' </summary>
  Private Function XMLReadLogEntriesBlock(ByVal Reader As XmlReader) As Boolean

    'read the logentries collection
    Dim newvalue As String = ""
    Dim count As Integer = 0

    newvalue = Reader.GetAttribute("count")
    count = CInt(Val(newvalue))

    ' An empty log is written as a self-closing element with no end tag, so reading on would run
    ' past it into the rest of the campaign; returning here avoids that.
    If count = 0 Then Return True

    ' Puts the reader back on the element node before its children are read.
    Reader.MoveToElement()

    Dim anEntry As LogEntry

    While (Reader.Read)

      Select Case Reader.NodeType

        Case XmlNodeType.Element
          Select Case Reader.Name

            Case "logentry"
              anEntry = New LogEntry
              ' Each LogEntry reads its own subtree from the current element.
              anEntry.XMLRead(Reader)
              Log.Add(anEntry)

          End Select

        Case XmlNodeType.EndElement
          If Reader.Name = "logentries" Then Exit While
      End Select

    End While

    Return True

  End Function


  ''' <summary>
  ''' Element names here match the ones XMLRead recognizes, so the two must change together.
  ''' </summary>
  Public Sub XMLWrite(ByVal Writer As XmlWriter)

    Dim anEntry As LogEntry
    Dim index As Integer

    Writer.WriteStartElement("campaign")

    'write campaign info
    Writer.WriteElementString("name", Name)
    Writer.WriteElementString("basetl", BaseTL)
    Writer.WriteElementString("basepoints", OutNumberShorter(BasePoints))
    Writer.WriteElementString("disadlimit", OutNumberShorter(DisadLimit))
    Writer.WriteElementString("quirklimit", OutNumberShorter(QuirkLimit))
    If HasDisadLimit Then
      ' -1 is the numeric value of VB True; XMLRead treats anything but "0" as true.
      Writer.WriteElementString("hasdisadlimit", "-1")
    Else
      Writer.WriteElementString("hasdisadlimit", "0")
    End If
    If HasQuirkLimit Then
      Writer.WriteElementString("hasquirklimit", "-1")
    Else
      Writer.WriteElementString("hasquirklimit", "0")
    End If

    Writer.WriteElementString("loggedpoints", OutNumberShorter(LoggedPoints))
    Writer.WriteElementString("otherpoints", OutNumberShorter(OtherPoints))
    Writer.WriteElementString("totalpoints", OutNumberShorter(TotalPoints))

    Writer.WriteElementString("loggedmoney", OutNumberShorter(LoggedMoney))
    Writer.WriteElementString("othermoney", OutNumberShorter(OtherMoney))
    Writer.WriteElementString("totalmoney", OutNumberShorter(TotalMoney))

    'write log
    Writer.WriteStartElement("logentries")
    ' The count attribute lets XMLReadLogEntriesBlock skip an empty log.
    Writer.WriteAttributeString("count", Log.Count.ToString)

    For index = 1 To Log.Count
      anEntry = CType(Log(index), Global.GCA5Engine.LogEntry)
      anEntry.XMLWrite(Writer)
    Next index

    ' The first call closes logentries, the second closes campaign.
    Writer.WriteEndElement()
    Writer.WriteEndElement()

  End Sub

End Class
