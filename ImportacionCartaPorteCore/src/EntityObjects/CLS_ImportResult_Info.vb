' Reports the outcome of an import: a result type, a message, a register total and the list of
' items left unprocessed.
Namespace EntityObjects
Public Class CLS_ImportResult_Info
    Public Enum eResultType
        ''' <summary>
        ''' ERROR is bracketed because Error is a Visual Basic keyword; its value is 0, so a new
        ''' instance's ResultType starts as ERROR.
        ''' </summary>
        [ERROR] = 0
        SUCCESS = 1
    End Enum
    Private _ResultType As eResultType
    Private _Message As String
    Private _TotalRegisters As Integer
    ''' <summary>
    ''' Each instance starts with its own empty list, but the setter accepts Nothing; TotalRegisters
    ''' is not derived from the list's count.
    ''' </summary>
    Private _Unprocessed As New List(Of String)
    Public Property ResultType() As eResultType
        Get
            Return _ResultType
        End Get
        Set(ByVal value As eResultType)
            _ResultType = value
        End Set
    End Property
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property
    Public Property TotalRegisters() As Integer
        Get
            Return _TotalRegisters
        End Get
        Set(ByVal value As Integer)
            _TotalRegisters = value
        End Set
    End Property
    Public Property Unprocessed() As List(Of String)
        Get
            Return _Unprocessed
        End Get
        Set(ByVal value As List(Of String))
            _Unprocessed = value
        End Set
    End Property
End Class
End Namespace
