''' <summary>
''' Options and result for a data library that is needed but could not be found.
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class LibraryNeededOptions
    Private _FileName As String
    Private _Message As String
    Private _Canceled As Boolean
    Private _OptionsFlag As Integer
    Private _ResultChosen As Integer

    ''' <summary>
    ''' Every field is given a value here, so neither string is Nothing. Canceled starts as True, so
    ''' a caller reading the result before any handler changes it sees a cancellation. OptionsFlag
    ''' and ResultChosen start at zero.
    ''' </summary>
    Public Sub New()
        FileName = ""
        Message = ""
        Canceled = True
        OptionsFlag = 0
        ResultChosen = 0
    End Sub

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal Value As String)
            _Message = Value
        End Set
    End Property

    Public Property Canceled() As Boolean
        Get
            Return _Canceled
        End Get
        Set(ByVal Value As Boolean)
            _Canceled = Value
        End Set
    End Property

    Public Property OptionsFlag() As Integer
        Get
            Return _OptionsFlag
        End Get
        Set(ByVal Value As Integer)
            _OptionsFlag = Value
        End Set
    End Property

    Public Property ResultChosen() As Integer
        Get
            Return _ResultChosen
        End Get
        Set(ByVal Value As Integer)
            _ResultChosen = Value
        End Set
    End Property

End Class
