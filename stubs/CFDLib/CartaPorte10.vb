' Stands in for the outside library CFDLib (entities of the Carta Porte 1.0 complement,
' http://www.sat.gob.mx/CartaPorte), which cannot be had. Only the members the importer reads;
' names follow the SAT schema. Attributes are Strings, so an absent one reads as Nothing.
Imports System.Xml.Serialization

Namespace CFDLib.Entities.Complementos.CartaPorte

    Public Enum CartaPorteTranspInternac
        <XmlEnum("Sí")> Sí
        No
    End Enum

    Public Class CartaPorte
        <XmlAttribute> Public Property Version As String
        <XmlAttribute> Public Property TranspInternac As CartaPorteTranspInternac
        <XmlAttribute> Public Property EntradaSalidaMerc As String
        <XmlAttribute> Public Property ViaEntradaSalida As String
        <XmlAttribute> Public Property TotalDistRec As String
        <XmlArrayItem("Ubicacion", IsNullable:=False)> Public Property Ubicaciones As CartaPorteUbicacion()
        Public Property Mercancias As CartaPorteMercancias
        Public Property FiguraTransporte As CartaPorteFiguraTransporte
    End Class

    ''' <summary>Domicilio of a location or of a figure (one shape for all of them).</summary>
    Public Class CartaPorteDomicilio
        <XmlAttribute> Public Property Calle As String
        <XmlAttribute> Public Property NumeroExterior As String
        <XmlAttribute> Public Property NumeroInterior As String
        <XmlAttribute> Public Property Colonia As String
        <XmlAttribute> Public Property Localidad As String
        <XmlAttribute> Public Property Referencia As String
        <XmlAttribute> Public Property Municipio As String
        <XmlAttribute> Public Property Estado As String
        <XmlAttribute> Public Property Pais As String
        <XmlAttribute> Public Property CodigoPostal As String
    End Class

    Public Class CartaPorteUbicacion
        <XmlAttribute> Public Property TipoEstacion As String
        <XmlAttribute> Public Property DistanciaRecorrida As String
        Public Property Origen As CartaPorteUbicacionOrigen
        Public Property Destino As CartaPorteUbicacionDestino
        Public Property Domicilio As CartaPorteDomicilio
    End Class

    Public Class CartaPorteUbicacionOrigen
        <XmlAttribute> Public Property IDOrigen As String
        <XmlAttribute> Public Property RFCRemitente As String
        <XmlAttribute> Public Property NombreRemitente As String
        <XmlAttribute> Public Property NumRegIdTrib As String
        <XmlAttribute> Public Property ResidenciaFiscal As String
        <XmlAttribute> Public Property NumEstacion As String
        <XmlAttribute> Public Property NombreEstacion As String
        ' Read with .ToString(): absent gives "" rather than Nothing.
        <XmlAttribute> Public Property NavegacionTrafico As String = ""
        <XmlAttribute> Public Property FechaHoraSalida As String
    End Class

    Public Class CartaPorteUbicacionDestino
        <XmlAttribute> Public Property IDDestino As String
        <XmlAttribute> Public Property RFCDestinatario As String
        <XmlAttribute> Public Property NombreDestinatario As String
        <XmlAttribute> Public Property NumRegIdTrib As String
        <XmlAttribute> Public Property ResidenciaFiscal As String
        <XmlAttribute> Public Property NumEstacion As String
        <XmlAttribute> Public Property NombreEstacion As String
        ' Read with .ToString(): absent gives "" rather than Nothing.
        <XmlAttribute> Public Property NavegacionTrafico As String = ""
        <XmlAttribute> Public Property FechaHoraProgLlegada As String
    End Class

    Public Class CartaPorteMercancias
        <XmlAttribute> Public Property PesoBrutoTotal As String
        <XmlAttribute> Public Property UnidadPeso As String
        <XmlAttribute> Public Property PesoNetoTotal As String
        <XmlAttribute> Public Property NumTotalMercancias As String
        <XmlAttribute> Public Property CargoPorTasacion As String
        <XmlElement> Public Property Mercancia As CartaPorteMercanciasMercancia()
        Public Property AutotransporteFederal As CartaPorteMercanciasAutotransporteFederal
        Public Property TransporteMaritimo As CartaPorteMercanciasTransporteMaritimo
        Public Property TransporteAereo As CartaPorteMercanciasTransporteAereo
        Public Property TransporteFerroviario As CartaPorteMercanciasTransporteFerroviario
    End Class

    Public Class CartaPorteMercanciasMercancia
        <XmlAttribute> Public Property BienesTransp As String
        <XmlAttribute> Public Property ClaveSTCC As String
        <XmlAttribute> Public Property Descripcion As String
        <XmlAttribute> Public Property Cantidad As String
        <XmlAttribute> Public Property ClaveUnidad As String
        <XmlAttribute> Public Property Unidad As String
        <XmlAttribute> Public Property Dimensiones As String
        <XmlAttribute> Public Property MaterialPeligroso As String
        <XmlAttribute> Public Property CveMaterialPeligroso As String
        <XmlAttribute> Public Property Embalaje As String
        <XmlAttribute> Public Property DescripEmbalaje As String
        <XmlAttribute> Public Property PesoEnKg As String
        <XmlAttribute> Public Property ValorMercancia As String
        <XmlAttribute> Public Property Moneda As String
        <XmlAttribute> Public Property FraccionArancelaria As String
        <XmlAttribute> Public Property UUIDComercioExt As String
        <XmlElement> Public Property CantidadTransporta As CartaPorteMercanciasMercanciaCantidadTransporta()
        Public Property DetalleMercancia As CartaPorteMercanciasMercanciaDetalleMercancia
    End Class

    Public Class CartaPorteMercanciasMercanciaCantidadTransporta
        <XmlAttribute> Public Property Cantidad As String
        <XmlAttribute> Public Property IDOrigen As String
        <XmlAttribute> Public Property IDDestino As String
        <XmlAttribute> Public Property CvesTransporte As String
    End Class

    Public Class CartaPorteMercanciasMercanciaDetalleMercancia
        <XmlAttribute> Public Property UnidadPeso As String
        <XmlAttribute> Public Property PesoBruto As String
        <XmlAttribute> Public Property PesoNeto As String
        <XmlAttribute> Public Property PesoTara As String
        <XmlAttribute> Public Property NumPiezas As String
    End Class

    Public Class CartaPorteMercanciasAutotransporteFederal
        <XmlAttribute> Public Property PermSCT As String
        <XmlAttribute> Public Property NumPermisoSCT As String
        <XmlAttribute> Public Property NombreAseg As String
        <XmlAttribute> Public Property NumPolizaSeguro As String
        Public Property IdentificacionVehicular As CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular
        <XmlArrayItem("Remolque", IsNullable:=False)> Public Property Remolques As CartaPorteMercanciasAutotransporteFederalRemolque()
    End Class

    Public Class CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular
        <XmlAttribute> Public Property ConfigVehicular As String
        <XmlAttribute> Public Property PlacaVM As String
        <XmlAttribute> Public Property AnioModeloVM As String
    End Class

    Public Class CartaPorteMercanciasAutotransporteFederalRemolque
        <XmlAttribute> Public Property SubTipoRem As String
        <XmlAttribute> Public Property Placa As String
    End Class

    Public Class CartaPorteMercanciasTransporteMaritimo
        <XmlAttribute> Public Property PermSCT As String
        <XmlAttribute> Public Property NumPermisoSCT As String
        <XmlAttribute> Public Property NombreAseg As String
        <XmlAttribute> Public Property NumPolizaSeguro As String
        <XmlAttribute> Public Property TipoEmbarcacion As String
        <XmlAttribute> Public Property Matricula As String
        <XmlAttribute> Public Property NumeroOMI As String
        <XmlAttribute> Public Property AnioEmbarcacion As String
        <XmlAttribute> Public Property NombreEmbarc As String
        <XmlAttribute> Public Property NacionalidadEmbarc As String
        <XmlAttribute> Public Property UnidadesDeArqBruto As String
        <XmlAttribute> Public Property TipoCarga As String
        <XmlAttribute> Public Property NumCertITC As String
        <XmlAttribute> Public Property Eslora As String
        <XmlAttribute> Public Property Manga As String
        <XmlAttribute> Public Property Calado As String
        <XmlAttribute> Public Property LineaNaviera As String
        <XmlAttribute> Public Property NombreAgenteNaviero As String
        <XmlAttribute> Public Property NumAutorizacionNaviero As String
        <XmlAttribute> Public Property NumViaje As String
        <XmlAttribute> Public Property NumConocEmbarc As String
        <XmlElement> Public Property Contenedor As CartaPorteMercanciasTransporteMaritimoContenedor()
    End Class

    Public Class CartaPorteMercanciasTransporteMaritimoContenedor
        <XmlAttribute> Public Property MatriculaContenedor As String
        <XmlAttribute> Public Property TipoContenedor As String
        <XmlAttribute> Public Property NumPrecinto As String
    End Class

    Public Class CartaPorteMercanciasTransporteAereo
        <XmlAttribute> Public Property PermSCT As String
        <XmlAttribute> Public Property NumPermisoSCT As String
        <XmlAttribute> Public Property MatriculaAeronave As String
        <XmlAttribute> Public Property NombreAseg As String
        <XmlAttribute> Public Property NumPolizaSeguro As String
        <XmlAttribute> Public Property NumeroGuia As String
        <XmlAttribute> Public Property LugarContrato As String
        <XmlAttribute> Public Property RFCTransportista As String
        <XmlAttribute> Public Property CodigoTransportista As String
        <XmlAttribute> Public Property NumRegIdTribTranspor As String
        <XmlAttribute> Public Property ResidenciaFiscalTranspor As String
        <XmlAttribute> Public Property NombreTransportista As String
        <XmlAttribute> Public Property RFCEmbarcador As String
        <XmlAttribute> Public Property NumRegIdTribEmbarc As String
        <XmlAttribute> Public Property ResidenciaFiscalEmbarc As String
        <XmlAttribute> Public Property NombreEmbarcador As String
    End Class

    Public Class CartaPorteMercanciasTransporteFerroviario
        <XmlAttribute> Public Property TipoDeServicio As String
        <XmlAttribute> Public Property NombreAseg As String
        <XmlAttribute> Public Property NumPolizaSeguro As String
        <XmlAttribute> Public Property Concesionario As String
        <XmlElement> Public Property DerechosDePaso As CartaPorteMercanciasTransporteFerroviarioDerechosDePaso()
        <XmlElement> Public Property Carro As CartaPorteMercanciasTransporteFerroviarioCarro()
    End Class

    Public Class CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
        <XmlAttribute> Public Property TipoDerechoDePaso As String
        <XmlAttribute> Public Property KilometrajePagado As String
    End Class

    Public Class CartaPorteMercanciasTransporteFerroviarioCarro
        <XmlAttribute> Public Property TipoCarro As String
        <XmlAttribute> Public Property MatriculaCarro As String
        <XmlAttribute> Public Property GuiaCarro As String
        <XmlAttribute> Public Property ToneladasNetasCarro As String
        <XmlElement> Public Property Contenedor As CartaPorteMercanciasTransporteFerroviarioCarroContenedor()
    End Class

    Public Class CartaPorteMercanciasTransporteFerroviarioCarroContenedor
        <XmlAttribute> Public Property TipoContenedor As String
        <XmlAttribute> Public Property PesoContenedorVacio As String
        <XmlAttribute> Public Property PesoNetoMercancia As String
    End Class

    Public Class CartaPorteFiguraTransporte
        <XmlAttribute> Public Property CveTransporte As String
        ' XmlSerializer cannot read an unwrapped jagged array: the Operadores elements are read
        ' into OperadoresXml and given as Operadores(group)(operator).
        <XmlElement("Operadores")> Public Property OperadoresXml As CartaPorteFiguraTransporteOperadores()
        <XmlIgnore> Public ReadOnly Property Operadores As CartaPorteFiguraTransporteOperadoresOperador()()
            Get
                Return OperadoresXml?.Select(Function(g) g.Operador).ToArray()
            End Get
        End Property
        <XmlElement> Public Property Propietario As CartaPorteFiguraTransportePropietario()
        <XmlElement> Public Property Arrendatario As CartaPorteFiguraTransporteArrendatario()
        <XmlElement> Public Property Notificado As CartaPorteFiguraTransporteNotificado()
    End Class

    Public Class CartaPorteFiguraTransporteOperadores
        <XmlElement> Public Property Operador As CartaPorteFiguraTransporteOperadoresOperador()
    End Class

    Public Class CartaPorteFiguraTransporteOperadoresOperador
        <XmlAttribute> Public Property RFCOperador As String
        <XmlAttribute> Public Property NumLicencia As String
        <XmlAttribute> Public Property NombreOperador As String
        <XmlAttribute> Public Property NumRegIdTribOperador As String
        <XmlAttribute> Public Property ResidenciaFiscalOperador As String
        Public Property Domicilio As CartaPorteDomicilio
    End Class

    Public Class CartaPorteFiguraTransportePropietario
        <XmlAttribute> Public Property RFCPropietario As String
        <XmlAttribute> Public Property NombrePropietario As String
        <XmlAttribute> Public Property NumRegIdTribPropietario As String
        <XmlAttribute> Public Property ResidenciaFiscalPropietario As String
        Public Property Domicilio As CartaPorteDomicilio
    End Class

    Public Class CartaPorteFiguraTransporteArrendatario
        <XmlAttribute> Public Property RFCArrendatario As String
        <XmlAttribute> Public Property NombreArrendatario As String
        <XmlAttribute> Public Property NumRegIdTribArrendatario As String
        <XmlAttribute> Public Property ResidenciaFiscalArrendatario As String
        Public Property Domicilio As CartaPorteDomicilio
    End Class

    Public Class CartaPorteFiguraTransporteNotificado
        <XmlAttribute> Public Property RFCNotificado As String
        <XmlAttribute> Public Property NombreNotificado As String
        <XmlAttribute> Public Property NumRegIdTribNotificado As String
        <XmlAttribute> Public Property ResidenciaFiscalNotificado As String
        Public Property Domicilio As CartaPorteDomicilio
    End Class

End Namespace
