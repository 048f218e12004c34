Imports ImportacionCartaPorteCore.EntityObjects
Imports ImportacionCartaPorteCore.General
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    ''' <summary>
    ''' Reads one invoice of a module's master book by UUID: SAT gMaestraSAT (UUIDSAT, XMLSAT),
    ''' GDT gMaestra (UUID, XML), VAL eFact_ReceivedCFD (UUID, CFDXML).
    ''' </summary>
    Public Class CLS_Comprobante_DAL

        Public Property ConnectionString As String

        ''' <summary>
        ''' The master row id, UUID and XML, and the header values of that XML; Nothing when the
        ''' module is not installed or has no invoice with this UUID.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String, Modulo As CLS_Enumeradores.eModuleName) As CLS_Comprobante_Info
            Dim dt As DataTable = GetMaestra(UUID, Modulo)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Dim Comprobante As New CLS_Comprobante_Info With {.ID = dt.Rows(0)("ID"), .uuid = dt.Rows(0)("UUID").ToString(), .XML = dt.Rows(0)("XML").ToString()}
            If String.IsNullOrWhiteSpace(Comprobante.XML) Then Return Comprobante

            ' cfdi:Comprobante with its cfdi:Emisor and cfdi:Receptor (CFDI 3.3 and 4.0 alike).
            Dim Cfdi As XElement = XDocument.Parse(Comprobante.XML).Root
            Dim Emisor As XElement = Cfdi.Element(Cfdi.Name.Namespace + "Emisor")
            Dim Receptor As XElement = Cfdi.Element(Cfdi.Name.Namespace + "Receptor")
            With Comprobante
                .VersionCFDI = CStr(Cfdi.Attribute("Version"))
                .Version = .VersionCFDI
                .SelloCFDI = CStr(Cfdi.Attribute("Sello"))
                .Serie = CStr(Cfdi.Attribute("Serie"))
                .Folio = CStr(Cfdi.Attribute("Folio"))
                .FechaFacturacion = CType(Cfdi.Attribute("Fecha"), DateTime?).GetValueOrDefault()
                .Moneda = CStr(Cfdi.Attribute("Moneda"))
                .TipoDeCambio = CType(Cfdi.Attribute("TipoCambio"), Double?).GetValueOrDefault()
                .Subtotal = CType(Cfdi.Attribute("SubTotal"), Double?).GetValueOrDefault()
                .Descuento = CType(Cfdi.Attribute("Descuento"), Double?).GetValueOrDefault()
                .Total = CType(Cfdi.Attribute("Total"), Double?).GetValueOrDefault()
                .TipoComprobante = CStr(Cfdi.Attribute("TipoDeComprobante"))
                .FormaDePago = CStr(Cfdi.Attribute("FormaPago"))
                .MetodoDePago = CStr(Cfdi.Attribute("MetodoPago"))
                .LugarExpedicion = CStr(Cfdi.Attribute("LugarExpedicion"))
                If Emisor IsNot Nothing Then
                    .RFCEmisor = CStr(Emisor.Attribute("Rfc"))
                    .RazonSocialEmisor = CStr(Emisor.Attribute("Nombre"))
                End If
                If Receptor IsNot Nothing Then
                    .RFCReceptor = CStr(Receptor.Attribute("Rfc"))
                    .RazonSocialReceptor = CStr(Receptor.Attribute("Nombre"))
                End If
            End With
            Return Comprobante
        End Function

        ''' <summary>
        ''' The stored XML; "" when the module is not installed or has no invoice with this UUID.
        ''' </summary>
        Public Function GetXMLComprobante(ByVal UUID As String, Modulo As CLS_Enumeradores.eModuleName) As String
            Dim dt As DataTable = GetMaestra(UUID, Modulo)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return ""
            Return dt.Rows(0)("XML").ToString()
        End Function

        ''' <summary>
        ''' The master row (ID, UUID, XML) of the invoice; Nothing when the module's master book is
        ''' not installed.
        ''' </summary>
        Private Function GetMaestra(ByVal UUID As String, Modulo As CLS_Enumeradores.eModuleName) As DataTable
            Dim Book, UUIDColumn, XMLColumn As String
            Select Case Modulo
                Case CLS_Enumeradores.eModuleName.AUDITANET
                    Book = "gMaestraSAT" : UUIDColumn = "UUIDSAT" : XMLColumn = "XMLSAT"
                Case CLS_Enumeradores.eModuleName.GUARDATA
                    Book = "gMaestra" : UUIDColumn = "UUID" : XMLColumn = "XML"
                Case CLS_Enumeradores.eModuleName.VALIDANET
                    Book = "eFact_ReceivedCFD" : UUIDColumn = "UUID" : XMLColumn = "CFDXML"
                Case Else
                    Return Nothing
            End Select
            Dim Tabla As String = New CLS_MAESTRA().GetHeaderTableName(Book)
            If String.IsNullOrEmpty(Tabla) Then Return Nothing
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT num_doc AS ID, `{1}` AS UUID, `{2}` AS XML FROM `{0}` WHERE `{1}` = @UUID ORDER BY num_doc LIMIT 1", Tabla, UUIDColumn, XMLColumn),
                                              ConnectionString, New SqlParameter("@UUID", UUID))
        End Function

    End Class
End Namespace
