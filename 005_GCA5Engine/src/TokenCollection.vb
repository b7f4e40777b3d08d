''' <summary>
''' Token pairs a token string with a numeric value and a reference key. TokenCollection keeps
''' Tokens in a 1-based VB Collection, each stored with or without a string key. Add, Item and
''' Remove reset ErrorCode to 0 and then set it to 5 for a missing key or 9 for a position outside
''' 1..Count, so callers should read ErrorCode right after the call. ClearTokensForItem removes the
''' tokens that match a given trait by its reference key, its name or its symbol tag.
''' </summary>
<Serializable()> Public Class Token

    Private _Token As String
    Private _Value As Double
    Private _ReferenceKey As String

    Public Property Token() As String
        Get
            Return _Token
        End Get
        Set(ByVal value As String)
            _Token = value
        End Set
    End Property

    Public Property Value() As Double
        Get
            Return _Value
        End Get
        Set(ByVal value As Double)
            _Value = value
        End Set
    End Property

    Public Property ReferenceKey() As String
        Get
            Return _ReferenceKey
        End Get
        Set(ByVal value As String)
            _ReferenceKey = value
        End Set
    End Property

    Public Sub New()
        _Token = ""
        _Value = 0.0#
        _ReferenceKey = ""
    End Sub

End Class


<Serializable()> Public Class TokenCollection
    'Collection of Tokens (see Token class above)
    Private pItems As Collection
    ''' <summary>
    ''' Status of the last Add, Item or Remove call, reset to 0 at the start of each; Count,
    ''' Contains and Clear leave it untouched.
    ''' </summary>
    Private pError As Integer

    Public ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = pError
        End Get
    End Property

    Public Sub Add(ByVal newItem As Token, Optional ByVal Key As String = "")
        pError = 0
        ' A key already present makes Add return quietly: the existing token stays, the new one is
        ' not stored, and ErrorCode remains 0.
        If Key <> "" AndAlso pItems.Contains(Key) Then
            Exit Sub
        Else
            Try
                ' An empty key is passed as Nothing, so the token is stored without a key and can
                ' only be reached by position.
                pItems.Add(newItem, If(Key = "", Nothing, Key))
            Catch ex As Exception
                ' Any failure from the Collection is shown in a message box and sent through
                ' Notify, then swallowed with ErrorCode still 0.
                MsgBox("TokenCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
                Notify("TokenCollection.Add: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
                Exit Sub
            End Try
        End If
    End Sub

    Public Function Count() As Integer
        Dim CollectionCount As Integer
        CollectionCount = pItems.Count
        Return CollectionCount
    End Function

    Public Sub Clear()
        pItems = New Collection
    End Sub

    Public Sub ClearTokensForItem(ByVal ItemObject As GCATrait)
        Dim StrLen As Integer
        Dim e As Integer
        Dim colonPos As Integer

        ' Tokens whose ReferenceKey is "k" followed by the trait's IDKey are removed outright,
        ' before any text matching is tried.
        Dim KeySearchString As String = "k" & ItemObject.IDKey
        Dim searchString As String = ItemObject.LCaseName
        Dim searchSymbol As String = ItemObject.TagItem("symbol").ToLower

        ' Walking from the last position down keeps the positions not yet visited valid after a
        ' Remove shifts the later items.
        For e = pItems.Count To 1 Step -1
            If pItems.Item(e).ReferenceKey = KeySearchString Then
                pItems.Remove(e)
            ElseIf InStr(1, LCase(pItems.Item(e).Token), searchString) > 0 Then
                ' For the name "st", an occurrence directly followed by ":" does not count; the
                ' loop skips past each such hit and removes the token at the first plain "st" or
                ' one that ends the text. For example "st:x" is kept, "st" is removed (hit at 1, 3
                ' is past length 2) and "st+1" is removed (third character "+").
                If searchString = "st" Then
                    StrLen = Len(pItems.Item(e).Token)
                    colonPos = InStr(1, LCase(pItems.Item(e).Token), searchString)
                    Do While colonPos > 0
                        If colonPos + 2 <= StrLen Then
                            If Mid(pItems.Item(e).Token, colonPos + 2, 1) = ":" Then
                                colonPos = InStr(colonPos + 3, LCase(pItems.Item(e).Token), searchString)
                            Else
                                pItems.Remove(e)
                                Exit Do
                            End If
                        Else
                            pItems.Remove(e)
                            Exit Do
                        End If
                    Loop
                Else
                    pItems.Remove(e)
                End If
            ElseIf searchSymbol <> "" Then
                ' Only reached when the token matched neither the key nor the name, and only if
                ' the trait's symbol tag is not empty.
                If InStr(1, LCase(pItems.Item(e).Token), searchSymbol) > 0 Then
                    pItems.Remove(e)
                End If
            End If
        Next
    End Sub

    Public Function Contains(ByVal Key As String) As Boolean
        Contains = (pItems.Contains(Key))
    End Function

    Public Function Item(ByVal Index As String) As Token
        pError = 0
        ' A missing key returns Nothing with ErrorCode 5.
        If pItems.Contains(Index) Then
            Item = pItems(Index)
            Exit Function
        Else
            pError = 5
        End If
        Return Nothing
    End Function

    Public Function Item(ByVal Index As Integer) As Token

        pError = 0
        ' Positions are 1-based; outside 1..Count the function returns Nothing and ErrorCode is 9.
        If Index > pItems.Count OrElse Index < 1 Then
            pError = 9
            Exit Function
        End If

        Return pItems(Index)

    End Function

    Public Sub Remove(ByVal Index As String)
        pError = 0
        ' An absent key sets ErrorCode 5 instead of letting Collection.Remove throw.
        If pItems.Contains(Index) Then
            pItems.Remove(Index)
        Else
            pError = 5
            Exit Sub
        End If
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        pError = 0
        ' Out-of-range positions set ErrorCode 9 and remove nothing.
        If Index > pItems.Count OrElse Index < 1 Then
            pError = 9
            Exit Sub
        Else
            pItems.Remove(Index)
        End If
    End Sub

    Public Sub New()
        pItems = New Collection
    End Sub

End Class
