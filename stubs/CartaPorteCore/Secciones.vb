' Stands in for the outside library CartaPorteCore (its section books), which cannot be had: the base
' data-access classes name each section's book, the base business classes give its book structure.
' Called members only, written from the callers (the parse methods and ProcesImport of ImportacionCartaPorteCore and ImportacionCartaPorteCoreBusines).
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace CartaPorteCore.DataLayer

    ''' <summary>The base book name of each section and the columns the importer writes into it.</summary>
    Friend Module CLS_Secciones
        Private Const Domicilio As String = " Pais Calle NumeroExterior NumeroInterior Colonia Localidad Referencia Municipio Estado CodigoPostal"
        Private Const Figura As String = "CartaPorteId:I ComprobanteId:D RFC ResidenciaFiscal Nombre NumRegIdTrib Extranjero:B DomicilioEspecificado:B" & Domicilio

        ''' <summary>Section → {book name, columns}. Columns: header names, then after "|" the detail
        ''' names; ":D" Decimal, ":B" Boolean, ":I" Integer, else String. row_guid, parent_row_guid and
        ''' num_doc come from the book itself.</summary>
        Friend ReadOnly Libros As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase) From {
            {"ComplementoCartaPorte", {"ComplementoCartaPorte", "ComprobanteId:D Version TransporteInternacional:B EntradaSalidaMercancia ViaEntradaSalida PaisOrigenDestino TotalDistanciaRecorrida FiguraCveTransporte UnidadPeso PesoBrutoTotal PesoNetoTotal NumTotalMercancias CargoPorTasacion TipoTransporte:I LogisticaInversaRecoleccionDevolucion IdCCP RegistroISTMO UbicacionPoloOrigen UbicacionPoloDestino"}},
            {"CartaPorteUbicacion", {"CartaPorteUbicacion", "CartaPorteId:I ComprobanteId:D TipoUbicacion IDUbicacion RFC Nombre NumRegIdTrib ResidenciaFiscal Extranjero:B NumEstacion NombreEstacion NavegacionTrafico FechaHora TipoEstacion DistanciaRecorrida Intermedio:B" & Domicilio}},
            {"CartaPorteMercancia", {"CartaPorteMercancia", "CartaPorteId:I PedimentosId:I GuiasIdentificacionId:I DocumentacionAduanerasId:I ComprobanteId:D BienesTransportados ClaveSTCC Descripcion Cantidad ClaveUnidad Unidad Dimensiones MaterialPeligroso CveMaterialPeligroso Embalaje DescripcionEmbalaje PesoEnKg ValorMercancia Moneda FraccionArancelaria UUIDComercioExterior DetUnidadPeso DetPesoBruto DetPesoNeto DetPesoTara DetNumPiezas SectorCOFEPRIS NombreIngredienteActivo NomQuimico DenominacionGenericaProd DenominacionDistintivaProd Fabricante FechaCaducidad LoteMedicamento FormaFarmaceutica CondicionesEspTransp RegistroSanitarioFolioAutorizacion PermisoImportacion FolioImpoVUCEM NumCAS RazonSocialEmpImp NumRegSanPlagCOFEPRIS DatosFabricante DatosFormulador DatosMaquilador UsoAutorizado TipoMateria DescripcionMateria" &
                "|IDOrigen IDDestino CveTransporte CantidadTransporta"}},
            {"CartaPortePedimento", {"CartaPortePedimentos", "|Pedimento"}},
            {"CartaPorteGuiaIdentificacion", {"CartaPorteGuiasIdentificacion", "|NumeroGuiaIdentificacion Descripcion Peso"}},
            {"CartaPorteDocumentacionAduanera", {"CartaPorteDocumentacionAduanera", "|TipoDocumento NumPedimento IdentDocAduanero RFCImpo"}},
            {"CartaPorteRegimenAduaneroCCP", {"CartaPorteRegimenAduaneroCCP", "CartaPorteId:I ComprobanteId:D RegimenAduanero"}},
            {"CartaPorteRemolqueCCP", {"CartaPorteRemolqueCCP", "|SubTipoRemCCP PlacaCCP"}},
            {"CartaPorteAutoTransporteFederal", {"CartaPorteAutoTransporteFederal", "CartaPorteId:I ComprobanteId:D PermisoSCT NumPermisoSCT NombreAseguradora NumPolizaSeguro ConfigVehicular PlacaVM AnioModeloVM PesoBrutoVehicular AseguraMedAmbiente PolizaMedAmbiente AseguraCarga PolizaCarga PrimaSeguro|SubTipoRemolque Placa"}},
            {"CartaPorteTransporteMaritimo", {"CartaPorteTransporteMaritimo", "CartaPorteId:I ComprobanteId:D PermisoSCT NumPermisoSCT NombreAseguradora NumPolizaSeguro TipoEmbarcacion Matricula NumeroOMI AnioEmbarcacion NombreEmbarcacion NacionalidadEmbarcacion UnidadesArqueoBruto TipoCarga NumeroCertificadoITC Eslora Manga Calado Puntal LineaNaviera NombreAgenteNaviero NumAutorizacionNaviero NumViaje NumConocimientoEmbarque PermisoTempNavegacion" &
                "|MatriculaContenedor TipoContenedor NumPrecinto IdCCPRelacionado PlacaVMCCP FechaCertificacionCCP"}},
            {"CartaPorteTransporteAereo", {"CartaPorteTransporteAereo", "CartaPorteId:I ComprobanteId:D PermisoSCT NumPermisoSCT MatriculaAeronave NombreAseguradora NumPolizaSeguro NumeroGuia LugarContrato CodigoTransportista RFCTransportista NombreTransportista NumRegIdTribTransportista ResidenciaFiscalTransportista RFCEmbarcador NombreEmbarcador NumRegIdTribEmbarcador ResidenciaFiscalEmbarcador"}},
            {"CartaPorteTransporteFerroviario", {"CartaPorteTransporteFerroviario", "CartaPorteId:I ComprobanteId:D TipoDeServicio TipoDeTrafico NombreAseguradora NumPolizaSeguro Concesionario|TipoDerechoDePaso KilometrajePagado"}},
            {"CartaPorteTransporteFerroviarioCarro", {"CartaPorteTransporteFerroviarioCarro", "CartaPorteId:I TransporteFerroviarioId:I ComprobanteId:D TipoCarro MatriculaCarro GuiaCarro ToneladasNetasCarro|TipoContenedor PesoContenedorVacio PesoNetoMercancia"}},
            {"CartaPortePropietario", {"CartaPortePropietario", Figura & "|ParteTransporteDet"}},
            {"CartaPorteOperador", {"CartaPorteOperador", Figura & " NumLicencia"}},
            {"CartaPorteNotificado", {"CartaPorteNotificado", Figura}},
            {"CartaPorteArrendatario", {"CartaPorteArrendatario", Figura & "|ParteTransporteDet"}}
        }

        ''' <summary>The entry of the section whose CartaPorteCore class (the one right above Base) Instance is.</summary>
        Friend Function Seccion(Instance As Object, Base As Type) As String()
            Dim t = Instance.GetType()
            While t.BaseType IsNot Base
                t = t.BaseType
            End While
            Return Libros(t.Name.Substring(4, t.Name.Length - 8))
        End Function
    End Module

    ''' <summary>Base of the section data-access classes: the section's base book name.</summary>
    Public MustInherit Class CLS_SeccionCartaPorte_DAL
        Public Overridable ReadOnly Property BookName As String
            Get
                Return Seccion(Me, GetType(CLS_SeccionCartaPorte_DAL))(0)
            End Get
        End Property
    End Class

    Public Class CLS_ComplementoCartaPorte_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteUbicacion_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteMercancia_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPortePedimento_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteGuiaIdentificacion_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteDocumentacionAduanera_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteRegimenAduaneroCCP_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteRemolqueCCP_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteAutoTransporteFederal_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteTransporteMaritimo_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteTransporteAereo_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteTransporteFerroviario_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteTransporteFerroviarioCarro_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPortePropietario_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteOperador_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteNotificado_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class
    Public Class CLS_CartaPorteArrendatario_DAL : Inherits CLS_SeccionCartaPorte_DAL : End Class

End Namespace

Namespace CartaPorteCore.BusinessLayer

    ''' <summary>Base of the section business classes. Each one keeps its data-access object in a
    ''' protected field m_&lt;Section&gt;_DAL that subclasses replace after construction, so the book
    ''' name is read through that field at call time.</summary>
    Public MustInherit Class CLS_SeccionCartaPorte_BAL
        Private Function DAL() As DataLayer.CLS_SeccionCartaPorte_DAL
            Dim t = Me.GetType()
            While t.BaseType IsNot GetType(CLS_SeccionCartaPorte_BAL)
                t = t.BaseType
            End While
            Return CType(t.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)(0).GetValue(Me), DataLayer.CLS_SeccionCartaPorte_DAL)
        End Function

        Public ReadOnly Property BookName As String
            Get
                Return DAL().BookName
            End Get
        End Property

        ''' <summary>The section's book (named after the current data-access object) with its columns.</summary>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim estructura As New CLS_BookStructure(BookName, AssemblyName)
            Dim partes = DataLayer.Seccion(Me, GetType(CLS_SeccionCartaPorte_BAL))(1).Split("|"c)
            estructura.HasDetails = partes.Length > 1
            For i = 0 To partes.Length - 1
                For Each columna In partes(i).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim nombre = columna.Split(":"c)
                    Dim tipo = GetType(String)
                    If nombre.Length > 1 Then tipo = If(nombre(1) = "D", GetType(Decimal), If(nombre(1) = "B", GetType(Boolean), GetType(Integer)))
                    If i = 0 Then estructura.AddHeader(nombre(0), tipo) Else estructura.AddDetail(nombre(0), tipo)
                Next
            Next
            Return estructura
        End Function
    End Class

    Public Class CLS_ComplementoCartaPorte_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_ComplementoCartaPorte_DAL As DataLayer.CLS_ComplementoCartaPorte_DAL = New DataLayer.CLS_ComplementoCartaPorte_DAL
    End Class
    Public Class CLS_CartaPorteUbicacion_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteUbicacion_DAL As DataLayer.CLS_CartaPorteUbicacion_DAL = New DataLayer.CLS_CartaPorteUbicacion_DAL
    End Class
    Public Class CLS_CartaPorteMercancia_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteMercancia_DAL As DataLayer.CLS_CartaPorteMercancia_DAL = New DataLayer.CLS_CartaPorteMercancia_DAL
    End Class
    Public Class CLS_CartaPortePedimento_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPortePedimento_DAL As DataLayer.CLS_CartaPortePedimento_DAL = New DataLayer.CLS_CartaPortePedimento_DAL
    End Class
    Public Class CLS_CartaPorteGuiaIdentificacion_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteGuiaIdentificacion_DAL As DataLayer.CLS_CartaPorteGuiaIdentificacion_DAL = New DataLayer.CLS_CartaPorteGuiaIdentificacion_DAL
    End Class
    Public Class CLS_CartaPorteDocumentacionAduanera_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteDocumentacionAduanera_DAL As DataLayer.CLS_CartaPorteDocumentacionAduanera_DAL = New DataLayer.CLS_CartaPorteDocumentacionAduanera_DAL
    End Class
    Public Class CLS_CartaPorteRegimenAduaneroCCP_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteRegimenAduaneroCCP_DAL As DataLayer.CLS_CartaPorteRegimenAduaneroCCP_DAL = New DataLayer.CLS_CartaPorteRegimenAduaneroCCP_DAL
    End Class
    Public Class CLS_CartaPorteRemolqueCCP_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteRemolqueCCP_DAL As DataLayer.CLS_CartaPorteRemolqueCCP_DAL = New DataLayer.CLS_CartaPorteRemolqueCCP_DAL
    End Class
    Public Class CLS_CartaPorteAutoTransporteFederal_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteAutoTransporteFederal_DAL As DataLayer.CLS_CartaPorteAutoTransporteFederal_DAL = New DataLayer.CLS_CartaPorteAutoTransporteFederal_DAL
    End Class
    Public Class CLS_CartaPorteTransporteMaritimo_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteTransporteMaritimo_DAL As DataLayer.CLS_CartaPorteTransporteMaritimo_DAL = New DataLayer.CLS_CartaPorteTransporteMaritimo_DAL
    End Class
    Public Class CLS_CartaPorteTransporteAereo_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteTransporteAereo_DAL As DataLayer.CLS_CartaPorteTransporteAereo_DAL = New DataLayer.CLS_CartaPorteTransporteAereo_DAL
    End Class
    Public Class CLS_CartaPorteTransporteFerroviario_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteTransporteFerroviario_DAL As DataLayer.CLS_CartaPorteTransporteFerroviario_DAL = New DataLayer.CLS_CartaPorteTransporteFerroviario_DAL
    End Class
    Public Class CLS_CartaPorteTransporteFerroviarioCarro_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteTransporteFerroviarioCarro_DAL As DataLayer.CLS_CartaPorteTransporteFerroviarioCarro_DAL = New DataLayer.CLS_CartaPorteTransporteFerroviarioCarro_DAL
    End Class
    Public Class CLS_CartaPortePropietario_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPortePropietario_DAL As DataLayer.CLS_CartaPortePropietario_DAL = New DataLayer.CLS_CartaPortePropietario_DAL
    End Class
    Public Class CLS_CartaPorteOperador_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteOperador_DAL As DataLayer.CLS_CartaPorteOperador_DAL = New DataLayer.CLS_CartaPorteOperador_DAL
    End Class
    Public Class CLS_CartaPorteNotificado_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteNotificado_DAL As DataLayer.CLS_CartaPorteNotificado_DAL = New DataLayer.CLS_CartaPorteNotificado_DAL
    End Class
    Public Class CLS_CartaPorteArrendatario_BAL : Inherits CLS_SeccionCartaPorte_BAL
        Protected m_CartaPorteArrendatario_DAL As DataLayer.CLS_CartaPorteArrendatario_DAL = New DataLayer.CLS_CartaPorteArrendatario_DAL
    End Class

End Namespace
