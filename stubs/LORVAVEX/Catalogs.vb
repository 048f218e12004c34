' Stand-in for the LORVAVEX invoicing satellite's SAT catalogs (CFDI and foreign-trade "CCE"
' catalogs) and its QR code book: each one describes its book, created by the verification. The
' QR code of an invoice is built with the QRCoder package and stored in that book.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports QRCoder

Namespace LORVAVEX.MINETRA.Satelites.Facturak.Business

    ''' <summary>A SAT catalog book (CFDI_x / CCE_x after the class name): key, description and validity.</summary>
    Public MustInherit Class CLS_CatalogoSATBAL
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Return New CLS_BookStructure(Regex.Replace(Me.GetType().Name, "^CLS_(CFDI|CCE)(\w+)BAL$", "$1_$2"), AssemblyName).
                AddHeader("Clave", GetType(String)).AddHeader("Descripcion", GetType(String)).
                AddHeader("FechaInicioVigencia", GetType(DateTime)).AddHeader("FechaFinVigencia", GetType(DateTime))
        End Function
    End Class

    Public Class CLS_CFDIAduanaBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIClaveProdServBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIClaveUnidadBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDICodigoPostalBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDICodigoPostal2BAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIFormaPagoBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIImpuestoBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIMetodoPagoBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIMonedaBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDINumPedimentoAduanaBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIPaisBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIPatenteAduanalBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIRegimenFiscalBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDITipoComprobanteBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDITipoFactorBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDITipoRelacionBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CFDIUsoCfdiBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CCEColoniaBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CCEEstadoBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CCEFraccionArancelariaBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CCEIncotermBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CCELocalidadBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CCEMotivoTrasladoBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CCEMunicipioBAL
        Inherits CLS_CatalogoSATBAL
    End Class

    Public Class CLS_CCEUnidadAduanaBAL
        Inherits CLS_CatalogoSATBAL
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

    Public Class CLS_QRCodeBAL
        ''' <summary>The book eFact_QRCode: the QR image printed on a document of a book.</summary>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Return New CLS_BookStructure("eFact_QRCode", AssemblyName).AddHeader("IdBook", GetType(Integer)).AddHeader("IdDocumento", GetType(Integer)).
                AddHeader("UUID", GetType(String)).AddHeader("CadenaQR", GetType(String)).AddHeader("QRCode", GetType(Byte()))
        End Function

        ''' <summary>Stores for document Id of book BookId the PNG of the SAT verification QR: the
        ''' invoice's UUID, the receiver's RFC, the total and the last 8 characters of the seal.</summary>
        Public Sub BuildAndInsertQRCode(BookId As Integer, Id As Integer, Total As Double, TipoCambio As Double, VersionCFDI As String,
                                        SelloCFDI As String, RFCReceptor As String, UUID As String, PixelsPerModule As Integer)
            Dim cadena = String.Format(CultureInfo.InvariantCulture, "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?id={0}&rr={1}&tt={2:0.000000}&fe={3}",
                UUID, RFCReceptor, Total, SelloCFDI.Substring(Math.Max(0, SelloCFDI.Length - 8)))
            Dim png = New PngByteQRCode(New QRCodeGenerator().CreateQrCode(cadena, QRCodeGenerator.ECCLevel.M)).GetGraphic(PixelsPerModule)
            SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO `{0}` (row_guid, IdBook, IdDocumento, UUID, CadenaQR, QRCode) VALUES (UUID(), @book, @id, @uuid, @cadena, @png)", TableName()),
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, SqlArg("@book", BookId), SqlArg("@id", Id), SqlArg("@uuid", UUID), SqlArg("@cadena", cadena), SqlArg("@png", png))
        End Sub

        Public Sub DeleteQRCode(BookId As Integer, Id As Integer)
            SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM `{0}` WHERE IdBook = @book AND IdDocumento = @id", TableName()),
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, SqlArg("@book", BookId), SqlArg("@id", Id))
        End Sub

        Private Shared Function TableName() As String
            Return New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_QRCode")
        End Function
    End Class

End Namespace
