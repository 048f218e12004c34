Imports System.Data.SqlClient
Imports System.IO
Imports ImportacionCartaPorteCore.DataLayer
Imports ImportacionCartaPorteCore.General
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>One invoice by UUID (ICAM…ICAX): its XML and header from the module's master book, its QR code and its PDF.</summary>
Public Class ComprobanteTests
    Private ReadOnly m_DAL As New CLS_Comprobante_DAL

    Public Sub New()
        TestDatabase.Ensure()
        TestDatabase.Shell($"mysql -uroot {TestDatabase.Name} < ""{Path.Combine(TestDatabase.RepoRoot, "stubs", "db", "modules.sql")}""")
        m_DAL.ConnectionString = CONFIG.SystemConnectionString
    End Sub

    ''' <summary>Stores a sample invoice in a master table as the module would; returns its num_doc.</summary>
    Private Shared Function InsertInvoice(Table As String, UUIDColumn As String, XMLColumn As String, Sample As String, UUID As String) As Integer
        Return Convert.ToInt32(SqlHelper.ExecuteScalar(String.Format("INSERT INTO {0} ({1}, {2}) VALUES (@uuid, @xml); SELECT LAST_INSERT_ID();", Table, UUIDColumn, XMLColumn),
            CONFIG.SystemConnectionString, New SqlParameter("@uuid", UUID), New SqlParameter("@xml", File.ReadAllText(Path.Combine(TestDatabase.Folder, "data", Sample)))))
    End Function

    <Theory>
    <InlineData(CLS_Enumeradores.eModuleName.AUDITANET, "GMAESTRASAT", "UUIDSAT", "XMLSAT", "cp10_autotransporte.xml", "A1B2C3D4-1000-4E5F-8A9B-0C1D2E3F4A10", 11600.0, "3.3", "c2VsbG9DRkQxMA==", "CIN020202CD2")>
    <InlineData(CLS_Enumeradores.eModuleName.GUARDATA, "GMAESTRA", "UUID", "XML", "cp20_maritimo.xml", "A1B2C3D4-2000-4E5F-8A9B-0C1D2E3F4A20", 58000.0, "3.3", "c2VsbG9DRkQyMA==", "IMP060606IJ6")>
    <InlineData(CLS_Enumeradores.eModuleName.VALIDANET, "eFact_ReceivedCFD", "UUID", "CFDXML", "cp30_aereo.xml", "A1B2C3D4-3000-4E5F-8A9B-0C1D2E3F4A30", 9280.0, "4.0", "c2VsbG9DRkQzMA==", "FAR080808PQ9")>
    Public Sub InvoiceOfEachModuleByUUID(Modulo As CLS_Enumeradores.eModuleName, Table As String, UUIDColumn As String, XMLColumn As String, Sample As String,
                                         UUID As String, Total As Double, Version As String, Sello As String, RFCReceptor As String)
        Dim id = InsertInvoice(Table, UUIDColumn, XMLColumn, Sample, UUID)

        Assert.Equal(File.ReadAllText(Path.Combine(TestDatabase.Folder, "data", Sample)), m_DAL.GetXMLComprobante(UUID, Modulo))
        Dim c = m_DAL.GetComprobante(UUID, Modulo)
        Assert.Equal({id.ToString(), UUID, Version, Sello, RFCReceptor}, {c.ID.ToString(), c.uuid, c.VersionCFDI, c.SelloCFDI, c.RFCReceptor})
        Assert.Equal(Total, c.Total)

        Assert.Null(m_DAL.GetComprobante("00000000-0000-0000-0000-000000000000", Modulo))
        Assert.Equal("", m_DAL.GetXMLComprobante("00000000-0000-0000-0000-000000000000", Modulo))
    End Sub

    ''' <summary>The path of DescargarPDF for a VAL invoice (ICAX): QR code stored under 97, the book id the VAL report's QR procedure reads,
    ''' report exported to a PDF naming the invoice id, QR code removed.</summary>
    <Fact>
    Public Sub PdfOfAnInvoiceWithItsQRCode()
        Dim forced As Boolean
        Call New CLS_Book().VerifyBookStruct(New CLS_QRCodeBAL().GetBookStructure("ImportacionCartaPorte"), forced)
        Call New ImportacionCartaPorteCore.BusinessLayer.CLS_ValidaNet().GetQRCode()
        Const UUID = "A1B2C3D4-3100-4E5F-8A9B-0C1D2E3F4A31"
        InsertInvoice("eFact_ReceivedCFD", "UUID", "CFDXML", "cp31_ferroviario.xml", UUID)
        Dim c = m_DAL.GetComprobante(UUID, CLS_Enumeradores.eModuleName.VALIDANET)
        Dim QR As New CLS_QRCodeBAL
        Dim qrRow = Function() SqlHelper.ExecuteDatatable("CALL USP_GetQRCodeVAL(@id)",
                                                          CONFIG.SystemConnectionString, New SqlParameter("@id", c.ID))

        QR.BuildAndInsertQRCode(97, c.ID, c.Total, c.TipoDeCambio, c.VersionCFDI, c.SelloCFDI, c.RFCReceptor, c.uuid, 2)
        Dim row = qrRow().Rows(0)
        Assert.Contains("?id=" & UUID & "&rr=ACN101010VW3&tt=2320.000000&fe=RkQzMQ==", row("CadenaQR").ToString())
        Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, CType(row("QRCode"), Byte()).Take(4).ToArray())

        Dim pdf = Path.Combine(TestDatabase.Folder, UUID & ".PDF")
        Using rpt = CLS_Report.LoadRPT(Path.Combine(TestDatabase.RepoRoot, "003_ImportacionCartaPorteCore", "src", "Resources", "Rpt_ComplementoCartaPorteVALV1.rpt"),
                                       New Hashtable From {{"@IDMAESTRA", c.ID.ToString()}})
            rpt.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, pdf)
        End Using
        TestDatabase.Shell($"pdftotext ""{pdf}"" ""{pdf}.txt""")
        Assert.Contains("@IDMAESTRA = " & c.ID, File.ReadAllText(pdf & ".txt"))

        QR.DeleteQRCode(97, c.ID)
        Assert.Equal(0, qrRow().Rows.Count)
    End Sub
End Class
