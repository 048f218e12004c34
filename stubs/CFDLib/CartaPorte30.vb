' Stands in for the outside library CFDLib (entities of the Carta Porte 3.0 complement,
' http://www.sat.gob.mx/CartaPorte30), which cannot be had. Only the members the importer reads;
' names follow the SAT schema. Attributes are Strings, so an absent one reads as Nothing.
Imports System.Xml.Serialization

Namespace CFDLib.Entities.Complementos.CartaPorte30

    Public Enum CartaPorteTranspInternac
        <XmlEnum("Sí")> Sí
        No
    End Enum

    Public Enum CartaPorteUbicacionTipoUbicacion
        Origen
        Destino
    End Enum

    Public Class CartaPorte
        <XmlAttribute> Public Property Version As String
        <XmlAttribute> Public Property IdCCP As String
        <XmlAttribute> Public Property TranspInternac As CartaPorteTranspInternac
        <XmlAttribute> Public Property EntradaSalidaMerc As String
        <XmlAttribute> Public Property PaisOrigenDestino As String
        <XmlAttribute> Public Property ViaEntradaSalida As String
        <XmlAttribute> Public Property TotalDistRec As String
        <XmlAttribute> Public Property RegistroISTMO As String
        <XmlAttribute> Public Property UbicacionPoloOrigen As String
        <XmlAttribute> Public Property UbicacionPoloDestino As String
        <XmlArrayItem("Ubicacion", IsNullable:=False)> Public Property Ubicaciones As CartaPorteUbicacion()
        Public Property Mercancias As CartaPorteMercancias
        <XmlArrayItem("TiposFigura", IsNullable:=False)> Public Property FiguraTransporte As CartaPorteTiposFigura()
    End Class

    ''' <summary>Domicilio of a location or of a figure (one shape for both).</summary>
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
        <XmlAttribute> Public Property TipoUbicacion As CartaPorteUbicacionTipoUbicacion
        <XmlAttribute> Public Property IDUbicacion As String
        <XmlAttribute> Public Property RFCRemitenteDestinatario As String
        <XmlAttribute> Public Property NombreRemitenteDestinatario As String
        <XmlAttribute> Public Property NumRegIdTrib As String
        <XmlAttribute> Public Property ResidenciaFiscal As String
        <XmlAttribute> Public Property NumEstacion As String
        <XmlAttribute> Public Property NombreEstacion As String
        ' Read with .ToString(): absent gives "" rather than Nothing.
        <XmlAttribute> Public Property NavegacionTrafico As String = ""
        <XmlAttribute> Public Property FechaHoraSalidaLlegada As String
        <XmlAttribute> Public Property TipoEstacion As String
        <XmlAttribute> Public Property DistanciaRecorrida As String
        Public Property Domicilio As CartaPorteDomicilio
    End Class

    Public Class CartaPorteMercancias
        <XmlAttribute> Public Property PesoBrutoTotal As String
        <XmlAttribute> Public Property UnidadPeso As String
        <XmlAttribute> Public Property PesoNetoTotal As String
        <XmlAttribute> Public Property NumTotalMercancias As String
        <XmlAttribute> Public Property CargoPorTasacion As String
        <XmlAttribute> Public Property LogisticaInversaRecoleccionDevolucion As String
        <XmlElement> Public Property Mercancia As CartaPorteMercanciasMercancia()
        Public Property Autotransporte As CartaPorteMercanciasAutotransporte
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
        <XmlAttribute> Public Property SectorCOFEPRIS As String
        <XmlAttribute> Public Property NombreIngredienteActivo As String
        <XmlAttribute> Public Property NomQuimico As String
        <XmlAttribute> Public Property DenominacionGenericaProd As String
        <XmlAttribute> Public Property DenominacionDistintivaProd As String
        <XmlAttribute> Public Property Fabricante As String
        <XmlAttribute> Public Property FechaCaducidad As String
        <XmlAttribute> Public Property LoteMedicamento As String
        <XmlAttribute> Public Property FormaFarmaceutica As String
        <XmlAttribute> Public Property CondicionesEspTransp As String
        <XmlAttribute> Public Property RegistroSanitarioFolioAutorizacion As String
        <XmlAttribute> Public Property PermisoImportacion As String
        <XmlAttribute> Public Property FolioImpoVUCEM As String
        <XmlAttribute> Public Property NumCAS As String
        <XmlAttribute> Public Property RazonSocialEmpImp As String
        <XmlAttribute> Public Property NumRegSanPlagCOFEPRIS As String
        <XmlAttribute> Public Property DatosFabricante As String
        <XmlAttribute> Public Property DatosFormulador As String
        <XmlAttribute> Public Property DatosMaquilador As String
        <XmlAttribute> Public Property UsoAutorizado As String
        <XmlAttribute> Public Property PesoEnKg As String
        <XmlAttribute> Public Property ValorMercancia As String
        <XmlAttribute> Public Property Moneda As String
        <XmlAttribute> Public Property FraccionArancelaria As String
        <XmlAttribute> Public Property UUIDComercioExt As String
        <XmlAttribute> Public Property TipoMateria As String
        <XmlAttribute> Public Property DescripcionMateria As String
        <XmlElement> Public Property DocumentacionAduanera As CartaPorteMercanciasMercanciaDocumentacionAduanera()
        <XmlElement> Public Property GuiasIdentificacion As CartaPorteMercanciasMercanciaGuiasIdentificacion()
        <XmlElement> Public Property CantidadTransporta As CartaPorteMercanciasMercanciaCantidadTransporta()
        Public Property DetalleMercancia As CartaPorteMercanciasMercanciaDetalleMercancia
    End Class

    Public Class CartaPorteMercanciasMercanciaDocumentacionAduanera
        <XmlAttribute> Public Property TipoDocumento As String
        <XmlAttribute> Public Property NumPedimento As String
        <XmlAttribute> Public Property IdentDocAduanero As String
        <XmlAttribute> Public Property RFCImpo As String
    End Class

    Public Class CartaPorteMercanciasMercanciaGuiasIdentificacion
        <XmlAttribute> Public Property NumeroGuiaIdentificacion As String
        <XmlAttribute> Public Property DescripGuiaIdentificacion As String
        <XmlAttribute> Public Property PesoGuiaIdentificacion As String
    End Class

    Public Class CartaPorteMercanciasMercanciaCantidadTransporta
        <XmlAttribute> Public Property Cantidad As String
        <XmlAttribute> Public Property IDOrigen As String
        <XmlAttribute> Public Property IDDestino As String
        <XmlAttribute> Public Property CvesTransporte As String
    End Class

    Public Class CartaPorteMercanciasMercanciaDetalleMercancia
        <XmlAttribute> Public Property UnidadPesoMerc As String
        <XmlAttribute> Public Property PesoBruto As String
        <XmlAttribute> Public Property PesoNeto As String
        <XmlAttribute> Public Property PesoTara As String
        <XmlAttribute> Public Property NumPiezas As String
    End Class

    Public Class CartaPorteMercanciasAutotransporte
        <XmlAttribute> Public Property PermSCT As String
        <XmlAttribute> Public Property NumPermisoSCT As String
        Public Property IdentificacionVehicular As CartaPorteMercanciasAutotransporteIdentificacionVehicular
        Public Property Seguros As CartaPorteMercanciasAutotransporteSeguros
        <XmlArrayItem("Remolque", IsNullable:=False)> Public Property Remolques As CartaPorteMercanciasAutotransporteRemolque()
    End Class

    Public Class CartaPorteMercanciasAutotransporteIdentificacionVehicular
        <XmlAttribute> Public Property ConfigVehicular As String
        <XmlAttribute> Public Property PesoBrutoVehicular As String
        <XmlAttribute> Public Property PlacaVM As String
        <XmlAttribute> Public Property AnioModeloVM As String
    End Class

    Public Class CartaPorteMercanciasAutotransporteSeguros
        <XmlAttribute> Public Property AseguraRespCivil As String
        <XmlAttribute> Public Property PolizaRespCivil As String
        <XmlAttribute> Public Property AseguraMedAmbiente As String
        <XmlAttribute> Public Property PolizaMedAmbiente As String
        <XmlAttribute> Public Property AseguraCarga As String
        <XmlAttribute> Public Property PolizaCarga As String
        <XmlAttribute> Public Property PrimaSeguro As String
    End Class

    Public Class CartaPorteMercanciasAutotransporteRemolque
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
        <XmlAttribute> Public Property Eslora As String
        <XmlAttribute> Public Property Manga As String
        <XmlAttribute> Public Property Calado As String
        <XmlAttribute> Public Property Puntal As String
        <XmlAttribute> Public Property LineaNaviera As String
        <XmlAttribute> Public Property NombreAgenteNaviero As String
        <XmlAttribute> Public Property NumAutorizacionNaviero As String
        <XmlAttribute> Public Property NumViaje As String
        <XmlAttribute> Public Property NumConocEmbarc As String
        <XmlAttribute> Public Property PermisoTempNavegacion As String
        <XmlElement> Public Property Contenedor As CartaPorteMercanciasTransporteMaritimoContenedor()
        ' Read on TransporteMaritimo (the SAT 3.0 schema nests RemolquesCCP in Contenedor).
        <XmlArrayItem("RemolqueCCP", IsNullable:=False)> Public Property RemolquesCCP As CartaPorteMercanciasTransporteMaritimoRemolqueCCP()
    End Class

    Public Class CartaPorteMercanciasTransporteMaritimoContenedor
        <XmlAttribute> Public Property MatriculaContenedor As String
        <XmlAttribute> Public Property TipoContenedor As String
        <XmlAttribute> Public Property NumPrecinto As String
        <XmlAttribute> Public Property IdCCPRelacionado As String
        <XmlAttribute> Public Property PlacaVMCCP As String
        <XmlAttribute> Public Property FechaCertificacionCCP As String
    End Class

    Public Class CartaPorteMercanciasTransporteMaritimoRemolqueCCP
        <XmlAttribute> Public Property SubTipoRemCCP As String
        <XmlAttribute> Public Property PlacaCCP As String
    End Class

    Public Class CartaPorteMercanciasTransporteAereo
        <XmlAttribute> Public Property PermSCT As String
        <XmlAttribute> Public Property NumPermisoSCT As String
        <XmlAttribute> Public Property MatriculaAeronave As String
        <XmlAttribute> Public Property NombreAseg As String
        <XmlAttribute> Public Property NumPolizaSeguro As String
        <XmlAttribute> Public Property NumeroGuia As String
        <XmlAttribute> Public Property LugarContrato As String
        <XmlAttribute> Public Property CodigoTransportista As String
        <XmlAttribute> Public Property RFCEmbarcador As String
        <XmlAttribute> Public Property NumRegIdTribEmbarc As String
        <XmlAttribute> Public Property ResidenciaFiscalEmbarc As String
        <XmlAttribute> Public Property NombreEmbarcador As String
    End Class

    Public Class CartaPorteMercanciasTransporteFerroviario
        <XmlAttribute> Public Property TipoDeServicio As String
        <XmlAttribute> Public Property TipoDeTrafico As String
        <XmlAttribute> Public Property NombreAseg As String
        <XmlAttribute> Public Property NumPolizaSeguro As String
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

    Public Class CartaPorteTiposFigura
        <XmlAttribute> Public Property TipoFigura As String
        <XmlAttribute> Public Property RFCFigura As String
        <XmlAttribute> Public Property NumLicencia As String
        <XmlAttribute> Public Property NombreFigura As String
        <XmlAttribute> Public Property NumRegIdTribFigura As String
        <XmlAttribute> Public Property ResidenciaFiscalFigura As String
        <XmlElement> Public Property PartesTransporte As CartaPorteTiposFiguraPartesTransporte()
        Public Property Domicilio As CartaPorteDomicilio
    End Class

    Public Class CartaPorteTiposFiguraPartesTransporte
        <XmlAttribute> Public Property ParteTransporte As String
    End Class

End Namespace
