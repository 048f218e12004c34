Imports System.Data.SqlClient
Imports System.IO
Imports ImportacionCartaPorteCore.DataLayer
Imports ImportacionCartaPorteCore.General
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>One invoice by UUID (ICAM…ICAX): its XML and header from the module's master book, its QR code and its PDF.</summary>
Public Class ComprobanteTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test case, so every InlineData row and
    ''' test gets its own DAL; its connection string stays empty until the constructor sets it.
    ''' </summary>
    Private ReadOnly m_DAL As New CLS_Comprobante_DAL

    ''' <summary>
    ''' Ensure runs first because on the first test it is what loads CONFIG, which the connection
    ''' string below is read from.
    ''' </summary>
    Public Sub New()
        TestDatabase.Ensure()
        ' The module script runs against the shared database for every test; Shell throws with
        ' mysql's output on a non-zero exit, so a failing script fails the test at construction.
        TestDatabase.Shell($"mysql -uroot {TestDatabase.Name} < ""{Path.Combine(TestDatabase.RepoRoot, "stubs", "db", "modules.sql")}""")
        m_DAL.ConnectionString = CONFIG.SystemConnectionString
    End Sub

    ''' <summary>
    ''' Tests that repoint CONFIG at a database of their own (NewDatabase, through
    ''' TestDatabase.Reset) are put back on the shared database's configuration here, so the next
    ''' test does not inherit it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestDatabase.LoadConfig()
    End Sub

    ''' <summary>Stores a sample invoice in a master table as the module would; returns its num_doc.</summary>
    Private Shared Function InsertInvoice(Table As String, UUIDColumn As String, XMLColumn As String, Sample As String, UUID As String) As Integer
        ' Table and column names can't be bound as parameters, so they are formatted into the text
        ' and only the UUID and XML are bound; LAST_INSERT_ID in the same batch returns the key
        ' generated for this row, later compared with the header's ID.
        Return Convert.ToInt32(SqlHelper.ExecuteScalar(String.Format("INSERT INTO {0} ({1}, {2}) VALUES (@uuid, @xml); SELECT LAST_INSERT_ID();", Table, UUIDColumn, XMLColumn),
            CONFIG.SystemConnectionString, New SqlParameter("@uuid", UUID), New SqlParameter("@xml", File.ReadAllText(Path.Combine(TestDatabase.Folder, "data", Sample)))))
    End Function

    ''' <summary>
    ''' xUnit runs the method once per InlineData row: each row names a module, its master table,
    ''' UUID and XML columns, a sample file and the header values expected from that sample.
    ''' </summary>
    <Theory>
    <InlineData(CLS_Enumeradores.eModuleName.AUDITANET, "GMAESTRASAT", "UUIDSAT", "XMLSAT", "cp10_autotransporte.xml", "A1B2C3D4-1000-4E5F-8A9B-0C1D2E3F4A10", 11600.0, "3.3", "c2VsbG9DRkQxMA==", "CIN020202CD2")>
    <InlineData(CLS_Enumeradores.eModuleName.GUARDATA, "GMAESTRA", "UUID", "XML", "cp20_maritimo.xml", "A1B2C3D4-2000-4E5F-8A9B-0C1D2E3F4A20", 58000.0, "3.3", "c2VsbG9DRkQyMA==", "IMP060606IJ6")>
    <InlineData(CLS_Enumeradores.eModuleName.VALIDANET, "eFact_ReceivedCFD", "UUID", "CFDXML", "cp30_aereo.xml", "A1B2C3D4-3000-4E5F-8A9B-0C1D2E3F4A30", 9280.0, "4.0", "c2VsbG9DRkQzMA==", "FAR080808PQ9")>
    Public Sub InvoiceOfEachModuleByUUID(Modulo As CLS_Enumeradores.eModuleName, Table As String, UUIDColumn As String, XMLColumn As String, Sample As String,
                                         UUID As String, Total As Double, Version As String, Sello As String, RFCReceptor As String)
        Dim id = InsertInvoice(Table, UUIDColumn, XMLColumn, Sample, UUID)

        ' The XML must come back identical to the file's text, so any trimming or re-encoding by
        ' the DAL fails this check.
        Assert.Equal(File.ReadAllText(Path.Combine(TestDatabase.Folder, "data", Sample)), m_DAL.GetXMLComprobante(UUID, Modulo))
        Dim c = m_DAL.GetComprobante(UUID, Modulo)
        ' Comparing the fields as one string array reports every mismatching field in a single
        ' failure; the ID is turned into text to fit in the array.
        Assert.Equal({id.ToString(), UUID, Version, Sello, RFCReceptor}, {c.ID.ToString(), c.uuid, c.VersionCFDI, c.SelloCFDI, c.RFCReceptor})
        Assert.Equal(Total, c.Total)

        ' The unknown-UUID case: no header object comes back, and the XML lookup answers an empty
        ' string rather than throwing.
        Assert.Null(m_DAL.GetComprobante("00000000-0000-0000-0000-000000000000", Modulo))
        Assert.Equal("", m_DAL.GetXMLComprobante("00000000-0000-0000-0000-000000000000", Modulo))
    End Sub

    ''' <summary>ICAI and ICAS from the launch line (CLS_MenuOption.VerPrintFormat, DescargarPDF) on a GUARDATA invoice: while the
    ''' printed format is shown, the GDT report's QR procedure finds the invoice's QR code; the PDF names the invoice; no QR row is left.</summary>
    <Fact>
    Public Sub PrintFormatAndPdfOfAGuardataInvoice()
        ' The returned folder holds the new database's configuration, and the launch line runs
        ' from it.
        Dim folder = NewDatabase("qr")
        ' The GUARDATA book structure must exist before AddInvoices, since it is what creates
        ' GMAESTRA.
        Call New ImportacionCartaPorteCore.BusinessLayer.CLS_Guardata().ExecuteAssemblyBookStructure()
        AddInvoices("GMAESTRA (UUID, XML, TIPOCOMPROBANTE)", "cp20_maritimo")
        Const UUID = "A1B2C3D4-2000-4E5F-8A9B-0C1D2E3F4A20"
        ' The table has just this one invoice, so the scalar is its num_doc; the QR procedure
        ' takes it as a parameter and the PDF is expected to name it.
        Dim id = Value("SELECT num_doc FROM GMAESTRA")

        ' Filled on the window thread and read only after RunShowing has joined that thread.
        Dim shown As DataTable = Nothing
        RunShowing(folder, "ADMIN ADMIN ICAI " & UUID,
                   Function(preview)
                       ' Queried while the preview window is still open, because once it closes no
                       ' QR row is left (checked below).
                       shown = SqlHelper.ExecuteDatatable("CALL USP_GetQRCodeGDT(@id)", CONFIG.SystemConnectionString, New SqlParameter("@id", id))
                       Return True
                   End Function)
        Assert.Equal(1, shown.Rows.Count)
        Assert.Contains("?id=" & UUID & "&rr=IMP060606IJ6&tt=58000.000000&fe=RkQyMA==", shown.Rows(0)("CadenaQR").ToString())
        ' Only the leading four bytes of the stored image are compared against a fixed header; the
        ' rest of the image is not checked.
        Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, CType(shown.Rows(0)("QRCode"), Byte()).Take(4).ToArray())
        Assert.Equal("0", Value("SELECT COUNT(*) FROM eFact_QRCode"))

        ' The save dialog is given a file in the test's folder; the program names the PDF after the UUID there.
        Dim message As String = Nothing
        ' The second run saves the PDF; each window is offered to the callback until it is closed.
        RunShowing(folder, "ADMIN ADMIN ICAS " & UUID,
                   Function(window)
                       Dim controls = window.Controls.Cast(Of Windows.Forms.Control)()
                       Dim save = controls.OfType(Of Windows.Forms.Button)().FirstOrDefault(Function(b) b.Text = "Save")
                       ' A window without a Save button is taken to be the closing message box:
                       ' its title is kept and the window is closed. If several appear, the last
                       ' title wins.
                       If save Is Nothing Then message = window.Text : Return True
                       ' A path typed into the "Save Here" box only chooses the folder; the file
                       ' name asserted below comes from the UUID, not from "elegido.PDF".
                       controls.OfType(Of Windows.Forms.ComboBox)().First(Function(c) c.Text = "Save Here").Text = Path.Combine(folder, "elegido.PDF")
                       save.PerformClick()
                       Return True
                   End Function)
        Dim pdf = Path.Combine(folder, UUID & ".PDF")
        Assert.Equal("Información", message)
        ' pdftotext turns the PDF into searchable text; Shell throws if the PDF is missing or
        ' can't be read, which fails the test here.
        TestDatabase.Shell($"pdftotext ""{pdf}"" ""{pdf}.txt""")
        Assert.Contains("@IDMAESTRA = " & id, File.ReadAllText(pdf & ".txt"))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM eFact_QRCode"))
    End Sub
End Class
