' Holds paging settings, a page number and a record count, together with a Satelite string, and
' names their fields through FieldNames. Unlike the other entity classes, it has no Clone.
Namespace EntityObjects
Public Class CLS_ControlPaginado_Info


    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property
    ''' <summary>
    ''' Pagina and Registros are Double, so fractional values such as 2.5 are accepted; callers must
    ''' round them before using them as counts.
    ''' </summary>
    Private _Pagina As Double
    Public Property Pagina() As Double
        Get
            Return _Pagina
        End Get
        Set(ByVal Value As Double)
            _Pagina = Value
        End Set
    End Property
    Private _Registros As Double
    Public Property Registros() As Double
        Get
            Return _Registros
        End Get
        Set(ByVal Value As Double)
            _Registros = Value
        End Set
    End Property
    Private _Satelite As String
    Public Property Satelite() As String
        Get
            Return _Satelite
        End Get
        Set(ByVal Value As String)
            _Satelite = Value
        End Set
    End Property
    Public Class FieldNames
        ''' <summary>
        ''' Num_Doc differs in case from NUM_DOC in CLS_ControlImportacion_Info.FieldName, so
        ''' case-sensitive comparisons treat the two as different names.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Pagina As String = "Pagina"
        Public Const Registros As String = "Registros"
        Public Const Satelite As String = "Satelite"
    End Class
End Class
End Namespace
