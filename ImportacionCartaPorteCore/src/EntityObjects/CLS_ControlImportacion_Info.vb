' Pairs a comprobante identifier and UUID with two import flags. The nested FieldName constants
' supply the names under which those values are read or written. Clone returns a shallow copy,
' which is independent here because every field is a value type or String.
Namespace EntityObjects
    Public Class CLS_ControlImportacion_Info
        Implements ICloneable

        Private _Id As Integer


        Private _UUID As String

        ''' <summary>
        ''' ComprobanteId is Decimal while CLS_Comprobante_Info.ID is Integer; an Integer converts
        ''' to it implicitly, but going back needs an explicit narrowing conversion such as CInt.
        ''' </summary>
        Private _ComprobanteId As Decimal
        Private _EsCartaPorte As Boolean
        Private _CPImportado As Boolean
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property
        Public Property UUID() As String
            Get
                Return _UUID
            End Get
            Set(ByVal Value As String)

                _UUID = Value
            End Set
        End Property
        Public Property ComprobanteId() As Decimal
            Get
                Return _ComprobanteId
            End Get
            Set(ByVal Value As Decimal)

                _ComprobanteId = Value
            End Set
        End Property
        Public Property EsCartaPorte() As Boolean
            Get
                Return _EsCartaPorte
            End Get
            Set(ByVal Value As Boolean)
                _EsCartaPorte = Value

            End Set
        End Property
        Public Property CPImportado() As Boolean
            Get
                Return _CPImportado
            End Get
            Set(ByVal Value As Boolean)

                _CPImportado = Value
            End Set
        End Property

        Public Function Clone() As Object Implements ICloneable.Clone

            Return MemberwiseClone()

        End Function

        Public Class FieldName
            ''' <summary>
            ''' Id maps to the name NUM_DOC rather than its own name, while the other constants
            ''' equal their property names, e.g. UUID maps to UUID.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"

            Public Const UUID As String = "UUID"
            Public Const ComprobanteId As String = "ComprobanteId"

            Public Const EsCartaPorte As String = "EsCartaPorte"
            Public Const CPImportado As String = "CPImportado"

        End Class

    End Class

End Namespace
