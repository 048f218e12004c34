' Carries the data of one comprobante record as a plain container of private fields, one public
' property per field, and a Clone method. No property validates, converts or derives anything, so
' the object holds exactly what callers last assigned. Related values such as Total and Subtotal,
' or Cancelado and FechaCancelacion, stay consistent only if callers set them together. Five
' properties (VersionCFDI, SelloCFDI, Version, FormaDePago, MetodoDePago) pass through a private
' property of the same name with an m_ prefix before reaching their field. Clone gives an
' independent copy because every field is a value type or String.
Namespace EntityObjects
''' <summary>
''' Implements ICloneable so callers can take a copy through the interface; Clone returns Object, so
''' the result has to be cast back with DirectCast or CType.
''' </summary>
Public Class CLS_Comprobante_Info
    Implements ICloneable
    ''' <summary>
    ''' The constructor is empty, so every field keeps its language default until a setter runs:
    ''' strings start as Nothing, numbers at 0, flags at False and dates at DateTime.MinValue.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Fields prefixed m_ and _ each back one public property; only the setters and Clone write
    ''' them.
    ''' </summary>
    Private m_ID As Integer
    ''' <summary>
    ''' Date fields default to DateTime.MinValue, which callers can test to tell an unset date from
    ''' a real one, since none of these fields is nullable.
    ''' </summary>
    Private m_FechaPago As DateTime
    Private m_FechaFacturacion As DateTime
    Private m_PeriodicidadPago As String
    Private m_TipoNomina As String
    Private m_IsValid As Boolean
    Private m_Cancelado As Boolean
    Private m_AcuseCancelado As String
    Private m_Moneda As String
    Private m_informacion As String
    ''' <summary>
    ''' Año is an Integer while Mes is a String, so the year and the month are stored in different
    ''' forms, and neither has a range check.
    ''' </summary>
    Private m_Año As Integer
    Private m_Mes As String
    Private m_AgrupacionId As Integer
    Private m_TipoComprobante As String
    Private m_FechaTimbrado As DateTime
    Private m_Origen As String
    Private m_uuid As String
    Private m_Serie As String
    Private m_Folio As String
    Private m_RFCEmisor As String
    Private m_RFCReceptor As String
    Private m_RazonSocialEmisor As String
    Private m_RazonSocialReceptor As String
    ''' <summary>
    ''' Money amounts here are Double, while MontoPago is Decimal; Double sums can pick up binary
    ''' rounding, e.g. 0.1 + 0.2 gives 0.30000000000000004 as Double but exactly 0.3 as Decimal.
    ''' </summary>
    Private m_Subtotal As Double
    Private m_Descuento As Double
    Private m_Iva As Double
    Private m_Total As Double
    Private m_XML As String
    Private m_IdPDF As Integer
    Private m_TipoDeCambio As Double
    Private m_ClaveNomina As String
    Private _PolizaGenerada As Boolean
    Private _FechaGeneracionPoliza As Date
    Private m_CanceladoContabilizado As Boolean
    Private m_ISHPorcentaje As Double
    Private m_ISHImporte As Double
    Private _Sucursal As Integer
    ''' <summary>
    ''' The _m_ fields back the private m_ properties further down, because those properties already
    ''' use the m_ names and a field cannot share a name with them.
    ''' </summary>
    Private _m_VersionCFDI As String
    Private _m_SelloCFDI As String
    Private _m_Version As String
    Private _m_FormaDePago As String
    Private _m_MetodoDePago As String
    Private m_EstatusSAT As String
    ''' <summary>
    ''' FechaIniSAT and FechaUltSAT are held as text, not DateTime, so nothing here parses or checks
    ''' their format, and comparing them compares strings.
    ''' </summary>
    Private m_FechaIniSAT As String
    Private m_FechaUltSAT As String
    Private m_Addenda As Boolean
    Private m_MontoPago As Decimal
    Private m_FechaCancelacion As Date
    Private m_FechaCambioEstatus As Date
    Private _LugarExpedicion As String
    ''' <summary>
    ''' SeConvirtioMXN is a standalone flag; setting it changes neither Moneda nor TipoDeCambio, and
    ''' setting those does not change it.
    ''' </summary>
    Private m_SeConvirtioMXN As Boolean
    Private _DeduccionImporteSAT As Double
    Private _Observaciones1 As String
    Private _Observaciones2 As String
    Private _Observaciones3 As String
    Private _Observaciones4 As String
    Private _Observaciones5 As String
    Private _numOrden As String
    Private m_EsCartaPorte As Boolean
    Private m_CpImportado As Boolean
    ''' <summary>
    ''' Like every public property in the class, ID just stores and returns its field with no
    ''' validation, so 0 and negative values are accepted.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property
    Public Property FechaPago() As DateTime
        Get
            Return m_FechaPago
        End Get
        Set(ByVal Value As DateTime)
            m_FechaPago = Value
        End Set
    End Property
    Public Property FechaFacturacion() As DateTime
        Get
            Return m_FechaFacturacion
        End Get
        Set(ByVal Value As DateTime)
            m_FechaFacturacion = Value
        End Set
    End Property
    Public Property PeriodicidadPago() As String
        Get
            Return m_PeriodicidadPago
        End Get
        Set(ByVal Value As String)
            m_PeriodicidadPago = Value
        End Set
    End Property
    Public Property TipoNomina() As String
        Get
            Return m_TipoNomina
        End Get
        Set(ByVal Value As String)
            m_TipoNomina = Value
        End Set
    End Property
    ''' <summary>
    ''' IsValid is a stored flag, not computed from the other fields; it reads False until a caller
    ''' sets it.
    ''' </summary>
    Public Property IsValid() As Boolean
        Get
            Return m_IsValid
        End Get
        Set(ByVal Value As Boolean)
            m_IsValid = Value
        End Set
    End Property
    ''' <summary>
    ''' Cancelado, AcuseCancelado, FechaCancelacion and CanceladoContabilizado are separate fields;
    ''' setting Cancelado to True leaves FechaCancelacion at DateTime.MinValue unless that is set
    ''' too.
    ''' </summary>
    Public Property Cancelado() As Boolean
        Get
            Return m_Cancelado
        End Get
        Set(ByVal value As Boolean)
            m_Cancelado = value
        End Set
    End Property
    Public Property AcuseCancelado() As String
        Get
            Return m_AcuseCancelado
        End Get
        Set(ByVal value As String)
            m_AcuseCancelado = value
        End Set
    End Property
    Public Property Moneda() As String
        Get
            Return m_Moneda
        End Get
        Set(ByVal value As String)
            m_Moneda = value
        End Set
    End Property
    Public Property Informacion() As String
        Get
            Return m_informacion
        End Get
        Set(ByVal value As String)
            m_informacion = value
        End Set
    End Property
    Public Property Año() As Integer
        Get
            Return m_Año
        End Get
        Set(ByVal value As Integer)
            m_Año = value
        End Set
    End Property
    Public Property Mes() As String
        Get
            Return m_Mes
        End Get
        Set(ByVal value As String)
            m_Mes = value
        End Set
    End Property
    Public Property AgrupacionId() As Integer
        Get
            Return m_AgrupacionId
        End Get
        Set(ByVal value As Integer)
            m_AgrupacionId = value
        End Set
    End Property
    Public Property TipoComprobante() As String
        Get
            Return m_TipoComprobante
        End Get
        Set(ByVal value As String)
            m_TipoComprobante = value
        End Set
    End Property
    Public Property FechaTimbrado() As DateTime
        Get
            Return m_FechaTimbrado
        End Get
        Set(ByVal value As DateTime)
            m_FechaTimbrado = value
        End Set
    End Property
    Public Property Origen() As String
        Get
            Return m_Origen
        End Get
        Set(ByVal value As String)
            m_Origen = value
        End Set
    End Property
    ''' <summary>
    ''' uuid is stored exactly as assigned, with no trimming, case change or format check, so two
    ''' values that differ only in case or whitespace are different strings here.
    ''' </summary>
    Public Property uuid() As String
        Get
            Return m_uuid
        End Get
        Set(ByVal value As String)
            m_uuid = value
        End Set
    End Property
    Public Property Serie() As String
        Get
            Return m_Serie
        End Get
        Set(ByVal value As String)
            m_Serie = value
        End Set
    End Property
    Public Property Folio() As String
        Get
            Return m_Folio
        End Get
        Set(ByVal value As String)
            m_Folio = value
        End Set
    End Property
    Public Property RFCEmisor() As String
        Get
            Return m_RFCEmisor
        End Get
        Set(ByVal value As String)
            m_RFCEmisor = value
        End Set
    End Property
    Public Property RFCReceptor() As String
        Get
            Return m_RFCReceptor
        End Get
        Set(ByVal value As String)
            m_RFCReceptor = value
        End Set
    End Property
    Public Property RazonSocialEmisor() As String
        Get
            Return m_RazonSocialEmisor
        End Get
        Set(ByVal value As String)
            m_RazonSocialEmisor = value
        End Set
    End Property
    Public Property RazonSocialReceptor() As String
        Get
            Return m_RazonSocialReceptor
        End Get
        Set(ByVal value As String)
            m_RazonSocialReceptor = value
        End Set
    End Property
    Public Property Subtotal() As Double
        Get
            Return m_Subtotal
        End Get
        Set(ByVal value As Double)
            m_Subtotal = value
        End Set
    End Property
    Public Property Descuento() As Double
        Get
            Return m_Descuento
        End Get
        Set(ByVal value As Double)
            m_Descuento = value
        End Set
    End Property
    Public Property Iva() As Double
        Get
            Return m_Iva
        End Get
        Set(ByVal value As Double)
            m_Iva = value
        End Set
    End Property
    ''' <summary>
    ''' Total is not derived from Subtotal, Descuento and Iva: setting Subtotal to 100 and Iva to 16
    ''' leaves Total at 0 until a caller assigns it.
    ''' </summary>
    Public Property Total() As Double
        Get
            Return m_Total
        End Get
        Set(ByVal value As Double)
            m_Total = value
        End Set
    End Property
    ''' <summary>
    ''' XML holds the whole document as one string; Clone copies the reference, and a later
    ''' assignment on either copy replaces only that copy's reference.
    ''' </summary>
    Public Property XML() As String
        Get
            Return m_XML
        End Get
        Set(ByVal value As String)
            m_XML = value
        End Set
    End Property
    Public Property IdPDF() As Integer
        Get
            Return m_IdPDF
        End Get
        Set(ByVal value As Integer)
            m_IdPDF = value
        End Set
    End Property
    ''' <summary>
    ''' TipoDeCambio starts at 0 and is never checked, so code that multiplies by it gets 0 until it
    ''' is set, and Double division by it gives Infinity or NaN.
    ''' </summary>
    Public Property TipoDeCambio() As Double
        Get
            Return m_TipoDeCambio
        End Get
        Set(ByVal value As Double)
            m_TipoDeCambio = value
        End Set
    End Property
    Public Property ClaveNomina() As String
        Get
            Return m_ClaveNomina
        End Get
        Set(ByVal value As String)
            m_ClaveNomina = value
        End Set
    End Property
    ''' <summary>
    ''' PolizaGenerada and FechaGeneracionPoliza are independent; setting the flag to True does not
    ''' record a date.
    ''' </summary>
    Public Property PolizaGenerada() As Boolean
        Get
            Return _PolizaGenerada
        End Get
        Set(ByVal value As Boolean)
            _PolizaGenerada = value
        End Set
    End Property
    Public Property FechaGeneracionPoliza() As Date
        Get
            Return _FechaGeneracionPoliza
        End Get
        Set(ByVal value As Date)
            _FechaGeneracionPoliza = value
        End Set
    End Property
    Public Property CanceladoContabilizado() As Boolean
        Get
            Return m_CanceladoContabilizado
        End Get
        Set(ByVal value As Boolean)
            m_CanceladoContabilizado = value
        End Set
    End Property
    ''' <summary>
    ''' ISHPorcentaje and ISHImporte are not linked: setting the percentage to 3 on a Subtotal of
    ''' 1000 leaves ISHImporte at 0 rather than 30.
    ''' </summary>
    Public Property ISHPorcentaje() As Double
        Get
            Return m_ISHPorcentaje
        End Get
        Set(ByVal value As Double)
            m_ISHPorcentaje = value
        End Set
    End Property
    Public Property ISHImporte() As Double
        Get
            Return m_ISHImporte
        End Get
        Set(ByVal value As Double)
            m_ISHImporte = value
        End Set
    End Property
    Public Property Sucursal() As Integer
        Get
            Return _Sucursal
        End Get
        Set(ByVal value As Integer)
            _Sucursal = value
        End Set
    End Property
    ''' <summary>
    ''' This private property is a pass-through: VersionCFDI reads and writes _m_VersionCFDI through
    ''' it, so logic added here would apply to every public access. SelloCFDI, Version, FormaDePago
    ''' and MetodoDePago follow the same two-step pattern.
    ''' </summary>
    Private Property m_VersionCFDI() As String
        Get
            Return _m_VersionCFDI
        End Get
        Set(ByVal value As String)
            _m_VersionCFDI = value
        End Set
    End Property
    ''' <summary>
    ''' VersionCFDI and Version are backed by different fields, so setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Public Property VersionCFDI() As String
        Get
            Return m_VersionCFDI
        End Get
        Set(ByVal value As String)
            m_VersionCFDI = value
        End Set
    End Property
    Private Property m_SelloCFDI() As String
        Get
            Return _m_SelloCFDI
        End Get
        Set(ByVal value As String)
            _m_SelloCFDI = value
        End Set
    End Property
    Public Property SelloCFDI() As String
        Get
            Return m_SelloCFDI
        End Get
        Set(ByVal value As String)
            m_SelloCFDI = value
        End Set
    End Property
    Private Property m_Version() As String
        Get
            Return _m_Version
        End Get
        Set(ByVal value As String)
            _m_Version = value
        End Set
    End Property
    Public Property Version() As String
        Get
            Return m_Version
        End Get
        Set(ByVal value As String)
            m_Version = value
        End Set
    End Property
    Private Property m_FormaDePago() As String
        Get
            Return _m_FormaDePago
        End Get
        Set(ByVal value As String)
            _m_FormaDePago = value
        End Set
    End Property
    Public Property FormaDePago() As String
        Get
            Return m_FormaDePago
        End Get
        Set(ByVal value As String)
            m_FormaDePago = value
        End Set
    End Property
    Private Property m_MetodoDePago() As String
        Get
            Return _m_MetodoDePago
        End Get
        Set(ByVal value As String)
            _m_MetodoDePago = value
        End Set
    End Property
    Public Property MetodoDePago() As String
        Get
            Return m_MetodoDePago
        End Get
        Set(ByVal value As String)
            m_MetodoDePago = value
        End Set
    End Property
    ''' <summary>
    ''' EstatusSAT is free text; no list of allowed values is enforced.
    ''' </summary>
    Public Property EstatusSAT As String
        Get
            Return m_EstatusSAT
        End Get
        Set(ByVal value As String)
            m_EstatusSAT = value
        End Set
    End Property
    Public Property FechaIniSAT As String
        Get
            Return m_FechaIniSAT
        End Get
        Set(ByVal value As String)
            m_FechaIniSAT = value
        End Set
    End Property
    Public Property FechaUltSAT As String
        Get
            Return m_FechaUltSAT
        End Get
        Set(ByVal value As String)
            m_FechaUltSAT = value
        End Set
    End Property
    Public Property Addenda As Boolean
        Get
            Return m_Addenda
        End Get
        Set(ByVal value As Boolean)
            m_Addenda = value
        End Set
    End Property
    ''' <summary>
    ''' MontoPago is the only Decimal amount. Assigning one of the Double amounts to it is a
    ''' narrowing conversion that needs CDec under Option Strict On, while the reverse widens
    ''' implicitly.
    ''' </summary>
    Public Property MontoPago As Decimal
        Get
            Return m_MontoPago
        End Get
        Set(ByVal value As Decimal)
            m_MontoPago = value
        End Set
    End Property
    Public Property FechaCancelacion As Date
        Get
            Return m_FechaCancelacion
        End Get
        Set(ByVal value As Date)
            m_FechaCancelacion = value
        End Set
    End Property
    ''' <summary>
    ''' FechaCambioEstatus is not updated when EstatusSAT changes; callers set both.
    ''' </summary>
    Public Property FechaCambioEstatus As Date
        Get
            Return m_FechaCambioEstatus
        End Get
        Set(ByVal value As Date)
            m_FechaCambioEstatus = value
        End Set
    End Property
    Public Property LugarExpedicion() As String
        Get
            Return _LugarExpedicion
        End Get
        Set(ByVal value As String)
            _LugarExpedicion = value
        End Set
    End Property
    Public Property SeConvirtioMXN As Boolean
        Get
            Return m_SeConvirtioMXN
        End Get
        Set(ByVal value As Boolean)
            m_SeConvirtioMXN = value
        End Set
    End Property
    Public Property DeduccionImporteSAT As Double
        Get
            Return _DeduccionImporteSAT
        End Get
        Set(ByVal value As Double)
            _DeduccionImporteSAT = value
        End Set
    End Property
    ''' <summary>
    ''' The Observaciones properties list Set before Get, which makes no difference in Visual Basic;
    ''' each one is a plain slot for text.
    ''' </summary>
    Public Property Observaciones1 As String
        Set(value As String)
            _Observaciones1 = value
        End Set
        Get
            Return _Observaciones1
        End Get
    End Property
    Public Property Observaciones2 As String
        Set(value As String)
            _Observaciones2 = value
        End Set
        Get
            Return _Observaciones2
        End Get
    End Property
    Public Property Observaciones3 As String
        Set(value As String)
            _Observaciones3 = value
        End Set
        Get
            Return _Observaciones3
        End Get
    End Property
    Public Property Observaciones4 As String
        Set(value As String)
            _Observaciones4 = value
        End Set
        Get
            Return _Observaciones4
        End Get
    End Property
    Public Property Observaciones5 As String
        Set(value As String)
            _Observaciones5 = value
        End Set
        Get
            Return _Observaciones5
        End Get
    End Property
    ''' <summary>
    ''' numOrden is the only property whose name starts with a lower-case letter; reflection or data
    ''' binding that looks it up by name must match that case.
    ''' </summary>
    Public Property numOrden As String
        Set(value As String)
            _numOrden = value
        End Set
        Get
            Return _numOrden
        End Get
    End Property
    ''' <summary>
    ''' EsCartaPorte and CpImportado share names with flags on CLS_ControlImportacion_Info, where
    ''' the second is spelled CPImportado, but neither class copies values to the other.
    ''' </summary>
    Public Property EsCartaPorte As Boolean
        Get
            Return m_EsCartaPorte
        End Get
        Set(value As Boolean)
            m_EsCartaPorte = value
        End Set
    End Property
    Public Property CpImportado As Boolean
        Get
            Return m_CpImportado
        End Get
        Set(value As Boolean)
            m_CpImportado = value
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy of all fields. Each field is a value type or String, so
    ''' changing a property on the copy never alters the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
End Namespace
