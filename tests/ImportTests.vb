Imports System.Data.SqlClient
Imports System.IO
Imports ImportacionCartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.Classes
Imports ImportacionCartaPorteCore.General.CLS_Enumeradores
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>Shared steps of the import tests: a database of the test's own with the modules installed,
''' ADMIN logged in, and sample invoices of tests/data in a module's master table.</summary>
Friend Module ImportSetup
    ''' <summary>
    ''' Reset creates the database Name_Suffix and points CONFIG at its folder; the module script,
    ''' the ADMIN login and the working directory are then set up against it, in that order.
    ''' </summary>
    Public Function NewDatabase(Suffix As String) As String
        Dim db = TestDatabase.Reset(Suffix)
        TestDatabase.Shell($"mysql -uroot {db} < ""{Path.Combine(TestDatabase.RepoRoot, "stubs", "db", "modules.sql")}""")
        ' gUsuario is read after Reset has repointed CONFIG.
        gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("ADMIN")
        ' The verification writes its images into the current directory.
        Environment.CurrentDirectory = TestDatabase.Folder
        ' This is the same folder Reset handed to LoadConfig, so an option launched from it reads
        ' the new database's configuration.
        Return Path.Combine(TestDatabase.Folder, db)
    End Function

    ''' <summary>Inserts the samples into the master table (Insert: "table (uuid, xml, tipo)").</summary>
    Public Sub AddInvoices(Insert As String, ParamArray Samples As String())
        ' Samples are named without an extension; ".xml" is added, so "cp20_maritimo" reads
        ' tests/data/cp20_maritimo.xml.
        For Each sample In Samples
            Dim xml = File.ReadAllText(Path.Combine(TestDatabase.Folder, "data", sample & ".xml"))
            ' The UUID is the first UUID="…" attribute in the text.
            Dim uuid = Text.RegularExpressions.Regex.Match(xml, "UUID=""([^""]+)""").Groups(1).Value
            ' Insert supplies the table and its three columns. For example, "GMAESTRA (UUID, XML,
            ' TIPOCOMPROBANTE)" becomes INSERT INTO GMAESTRA (UUID, XML, TIPOCOMPROBANTE) VALUES
            ' (@uuid, @xml, 'TRASLADO'), so every row gets the same type.
            SqlHelper.ExecuteNonQuery($"INSERT INTO {Insert} VALUES (@uuid, @xml, 'TRASLADO')", CONFIG.SystemConnectionString,
                                      New SqlParameter("@uuid", uuid), New SqlParameter("@xml", xml))
        Next
    End Sub

    ''' <summary>
    ''' Convert.ToString turns a Nothing or DBNull result into an empty string, and numbers into
    ''' text, so counts are asserted as strings such as "0".
    ''' </summary>
    Public Function Value(Sql As String) As String
        Return Convert.ToString(SqlHelper.ExecuteScalar(Sql, CONFIG.SystemConnectionString))
    End Function

    ''' <summary>Runs the launch line on a window thread; each window the option opens is handed to OnWindow, then closed unless
    ''' OnWindow returns False.</summary>
    Public Sub RunShowing(Folder As String, Line As String, OnWindow As Func(Of Windows.Forms.Form, Boolean))
        ' WinForms windows need a thread with a message loop of their own; the option's modal
        ' windows run theirs on this thread.
        Dim ui As New Threading.Thread(
            Sub()
                ' A WinForms timer ticks on the thread that created it, inside whatever message
                ' loop is running, so every 200 ms the open windows are handed to OnWindow while a
                ' modal window waits.
                Using timer As New Windows.Forms.Timer With {.Interval = 200}
                    AddHandler timer.Tick,
                        Sub()
                            ' ToList takes a snapshot, because closing a form changes OpenForms
                            ' during the loop.
                            For Each open In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                                ' A window left open is offered again on the next tick, so
                                ' OnWindow must cope with seeing the same window more than once.
                                If OnWindow(open) Then open.Close()
                            Next
                        End Sub
                    timer.Start()
                    ' The option runs synchronously on this thread and only returns once its
                    ' windows are closed, which ends the thread.
                    Call New ImportacionCartaPorte.Classes.CLS_MenuExecute().ExecuteOption(Nothing, Line, Folder)
                End Using
            End Sub)
        ' WinForms requires a single-threaded apartment.
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ' A window that is never closed keeps the option from returning; after 60 seconds the test
        ' fails with the launch line.
        Assert.True(ui.Join(60000), Line & ": a window did not close")
    End Sub

    ''' <summary>The text of a message box (Mono's MessageBoxForm), else Nothing.</summary>
    Public Function MessageText(Window As Windows.Forms.Form) As String
        ' The message box's text is read through reflection from a private field; ?. yields
        ' Nothing when the window has no such field, and CStr(Nothing) stays Nothing.
        Return CStr(Window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(Window))
    End Function
End Module

''' <summary>A host runs ICAD and ICAA through ImportacionCartaPorteCore's CLS_Execute on AUDITANET invoices (Carta Porte 1.0 and 2.0,
''' one without the complement, one malformed, one 3.1 that it does not read, one 2.0 that fails after its rail leg),
''' then ICAG with a failing step.</summary>
Public Class ExecuteImportTests
    Implements IDisposable

    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    ''' <summary>
    ''' NewDatabase repointed CONFIG; this puts it back on the shared database for the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestDatabase.LoadConfig()
    End Sub

    <Fact>
    Public Sub IcadRegistersAndIcaaImports()
        Dim folder = NewDatabase("imp")
        ' AUDITANET's book structure has to exist before AddInvoices, since it creates
        ' GMAESTRASAT.
        Call New CLS_AuditaNet().ExecuteAssemblyBookStructure()
        AddInvoices("GMAESTRASAT (UUIDSAT, XMLSAT, TIPOCOMPROBANTESAT)", "cp10_autotransporte", "cp20_maritimo", "sin_cartaporte", "malformado", "cp31_ferroviario", "cp20_ferroviario")

        ' ICAD only registers the invoices in ControlImportacionSAT; nothing is imported yet.
        Dim r = New CLS_Execute().ExecuteOption("1", "ADMIN ADMIN ICAD", folder)
        Assert.True(r.OK, r.Description)
        ' Each entry is the UUID's last two characters, '=', then EsCartaPorte and CPImportado as
        ' digits (+0 turns each bit into a number). So "10=10" is a Carta Porte not yet imported,
        ' and "00=00" is the sample without the complement.
        Assert.Equal("10=10,20=10,00=00,99=10,31=10,21=10", Value("SELECT GROUP_CONCAT(CONCAT(RIGHT(UUID, 2), '=', EsCartaPorte + 0, CPImportado + 0) ORDER BY num_doc) FROM ControlImportacionSAT"))
        ' Five pending: every invoice flagged as Carta Porte, including the malformed one and the
        ' 3.1.
        Assert.Equal(5, New CLS_ImportacionCartaPorte_BAL().getCantFaltxImport(eModuleName.AUDITANET))

        Dim log = Path.Combine(folder, "Temp", "BitacoraAUDITANET.txt")
        ' The log is deleted so that the asserts below see only this run's ICAA and ICAG output.
        If File.Exists(log) Then File.Delete(log)
        r = New CLS_Execute().ExecuteOption("1", "ADMIN ADMIN ICAA", folder)
        ' OK and Description are compared together, so a failure shows both.
        Assert.Equal({"True", "OK"}, {r.OK.ToString(), r.Description})

        ' One complement row each for the 1.0 and 2.0 invoices. CONCAT_WS skips NULLs, so the 2.0
        ' row has no transport figure key.
        Assert.Equal("1.0 912 01,2.0 560", Value("SELECT GROUP_CONCAT(CONCAT_WS(' ', Version, TotalDistanciaRecorrida, FiguraCveTransporte) ORDER BY num_doc) FROM ComplementoCartaPorteSAT"))
        Assert.Equal("1.0 ORIGEN CIN020202CD2 64000,1.0 DESTINO DCE030303EF3 03100,2.0 ORIGEN IMP060606IJ6 28200,2.0 DESTINO IMP060606IJ6 60950",
                     Value("SELECT GROUP_CONCAT(CONCAT_WS(' ', c.Version, u.TipoUbicacion, u.RFC, u.CodigoPostal) ORDER BY u.num_doc) FROM CartaPorteUbicacionSAT u JOIN ComplementoCartaPorteSAT c ON c.num_doc = u.CartaPorteId"))
        Assert.Equal("1.0 Tarimas de madera 1450.000 50,2.0 Fertilizante granulado 19800.000 400",
                     Value("SELECT GROUP_CONCAT(CONCAT_WS(' ', c.Version, m.Descripcion, m.DetPesoNeto, d.CantidadTransporta) ORDER BY m.num_doc) FROM CartaPorteMercanciaSAT m " &
                           "JOIN ComplementoCartaPorteSAT c ON c.num_doc = m.CartaPorteId JOIN CartaPorteMercanciaSATDET d ON d.parent_row_guid = m.row_guid"))
        ' The 2.0 goods item points at its pedimento and identification guide.
        Assert.Equal("Fertilizante granulado 23  48  3009  3001234 GUIA200000001", Value("SELECT CONCAT_WS(' ', m.Descripcion, pd.Pedimento, gd.NumeroGuiaIdentificacion) FROM CartaPorteMercanciaSAT m " &
                     "JOIN CartaPortePedimentosSAT p ON p.num_doc = m.PedimentosId JOIN CartaPortePedimentosSATDET pd ON pd.parent_row_guid = p.row_guid " &
                     "JOIN CartaPorteGuiasIdentificacionSAT g ON g.num_doc = m.GuiasIdentificacionId JOIN CartaPorteGuiasIdentificacionSATDET gd ON gd.parent_row_guid = g.row_guid"))
        ' Only the 1.0 invoice has federal road transport: its vehicle plate and its trailer's
        ' subtype and plate from the detail row.
        Assert.Equal("1.0 NLA1234 CTR004 RMQ5678", Value("SELECT CONCAT_WS(' ', c.Version, a.PlacaVM, d.SubTipoRemolque, d.Placa) FROM CartaPorteAutoTransporteFederalSAT a " &
                                                        "JOIN ComplementoCartaPorteSAT c ON c.num_doc = a.CartaPorteId JOIN CartaPorteAutoTransporteFederalSATDET d ON d.parent_row_guid = a.row_guid"))
        ' The sea leg of the 2.0 invoice, with its container from the detail row.
        Assert.Equal("2.0 BUQUE PACIFICO MSCU1234567", Value("SELECT CONCAT_WS(' ', c.Version, t.NombreEmbarcacion, d.MatriculaContenedor) FROM CartaPorteTransporteMaritimoSAT t " &
                                                          "JOIN ComplementoCartaPorteSAT c ON c.num_doc = t.CartaPorteId JOIN CartaPorteTransporteMaritimoSATDET d ON d.parent_row_guid = t.row_guid"))

        ' The 2.0 invoice that failed after its rail leg leaves no car behind.
        Assert.Equal("0", Value("SELECT COUNT(*) FROM CartaPorteTransporteFerroviarioCarroSAT"))

        ' Imported: 1.0 and 2.0; the malformed, the 3.1 and the failed 2.0 stay pending, and the log tells their failed passes.
        Assert.Equal("10=11,20=11,00=00,99=10,31=10,21=10", Value("SELECT GROUP_CONCAT(CONCAT(RIGHT(UUID, 2), '=', EsCartaPorte + 0, CPImportado + 0) ORDER BY num_doc) FROM ControlImportacionSAT"))
        ' Three pending after the pass: the malformed one, the 3.1 and the failed 2.0.
        Assert.Equal(3, New CLS_ImportacionCartaPorte_BAL().getCantFaltxImport(eModuleName.AUDITANET))
        Dim text = File.ReadAllText(log)
        ' The log's block for this pass: 5 records read, an empty message and 3 not processed,
        ' separated by CRLF.
        Assert.Contains("Registros: 5" & vbCrLf & "Mensage: " & vbCrLf & "No Procesados: 3", text)
        Assert.Contains("Reintentos restantes: 1", text)

        ' ICAG: a step that fails (the master table is gone) goes to its module's log, and the steps after it leave the answer at FALLO.
        SqlHelper.ExecuteNonQuery("DROP TABLE GMAESTRASAT", CONFIG.SystemConnectionString)
        ' With the master table dropped, a step of ICAG fails.
        r = New CLS_Execute().ExecuteOption("1", "ADMIN ADMIN ICAG", folder)
        Assert.Equal({"False", "FALLO"}, {r.OK.ToString(), r.Description})
        ' MariaDB's missing-table error text, written to the module's log.
        Assert.Contains("doesn't exist", File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub UnknownOptionIsRefused()
        Dim r = New CLS_Execute().ExecuteOption("1", "ADMIN ADMIN ICAZ", TestDatabase.Folder)
        Assert.False(r.OK)
        ' The unknown option is named in brackets in the answer.
        Assert.Equal("No se encontró la opción [ICAZ].", r.Description)
    End Sub
End Class

''' <summary>The exe's import (ImportacionCartaPorteCoreBusines' CLS_ImportacionCartaPorte_BAL.ImportXML) of GUARDATA invoices with Carta Porte 3.0 (air and sea),
''' 3.1 (rail and sea) and 1.0 (owner, no drivers).</summary>
Public Class ImportXmlTests
    Implements IDisposable

    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    ''' <summary>
    ''' NewDatabase repointed CONFIG; this puts it back on the shared database.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestDatabase.LoadConfig()
    End Sub

    <Fact>
    Public Sub ImportsVersions30And31()
        Dim folder = NewDatabase("imp4")
        ' The CHK verification builds the GUARDATA books, including GMAESTRA, before the invoices
        ' are added.
        Call New CLS_CHK_BAL().ExecuteAssemblyBookStructure()
        AddInvoices("GMAESTRA (UUID, XML, TIPOCOMPROBANTE)", "cp30_aereo", "cp31_ferroviario", "cp10_propietario")
        ' The control rows must exist before the pending count and the import, which work from
        ' them.
        Call New CLS_ControlImportacion_BAL().InsertAndValidateControlImportacion(eModuleName.GUARDATA)
        ' ExecutionPath is the new database's configuration folder.
        Dim import As New CLS_ImportacionCartaPorte_BAL With {.ConnectionString = CONFIG.SystemConnectionString, .ExecutionPath = folder}
        ' Three pending: one invoice per sample.
        Assert.Equal(3, import.getCantFaltxImport(eModuleName.GUARDATA))

        import.ImportXML(eModuleName.GUARDATA)

        ' CONCAT_WS skips NULLs, so the 1.0 row, which has no IdCCP and no entry or exit of goods,
        ' shows only "1.0".
        Assert.Equal("3.0 CCC30000-AAAA-4BBB-8CCC-000000000030,3.1 CCC31000-AAAA-4BBB-8CCC-000000000031 Entrada,1.0",
                     Value("SELECT GROUP_CONCAT(CONCAT_WS(' ', Version, IdCCP, EntradaSalidaMercancia) ORDER BY num_doc) FROM ComplementoCartaPorteGDT"))
        Assert.Equal("3.1 IMD", Value("SELECT CONCAT_WS(' ', c.Version, r.RegimenAduanero) FROM CartaPorteRegimenAduaneroCCPGDT r JOIN ComplementoCartaPorteGDT c ON c.num_doc = r.CartaPorteId"))
        ' Only locations flagged Extranjero are selected; the 3.1 invoice has one, with its
        ' foreign tax data.
        Assert.Equal("3.1 XEXX010101000 123456789 USA", Value("SELECT CONCAT_WS(' ', c.Version, u.RFC, u.NumRegIdTrib, u.ResidenciaFiscal) FROM CartaPorteUbicacionGDT u " &
                                                             "JOIN ComplementoCartaPorteGDT c ON c.num_doc = u.CartaPorteId WHERE u.Extranjero"))
        ' The goods point at their customs documents (3.1) and identification guides (3.0).
        Assert.Equal("Placa de acero 01 24  24  3420  4000123 ACN101010VW3", Value("SELECT CONCAT_WS(' ', m.Descripcion, d.TipoDocumento, d.NumPedimento, d.RFCImpo) FROM CartaPorteMercanciaGDT m " &
                     "JOIN CartaPorteDocumentacionAduaneraGDT h ON h.num_doc = m.DocumentacionAduanerasId JOIN CartaPorteDocumentacionAduaneraGDTDET d ON d.parent_row_guid = m.row_guid"))
        ' The goods item of the 3.0 invoice reaches its identification guide detail through the
        ' guide header.
        Assert.Equal("Amoxicilina GUIA300000001 250.000", Value("SELECT CONCAT_WS(' ', m.DenominacionGenericaProd, d.NumeroGuiaIdentificacion, d.Peso) FROM CartaPorteMercanciaGDT m " &
                     "JOIN CartaPorteGuiasIdentificacionGDT h ON h.num_doc = m.GuiasIdentificacionId JOIN CartaPorteGuiasIdentificacionGDTDET d ON d.parent_row_guid = m.row_guid"))
        Assert.Equal("3.0 XA-ACM AWB30000001", Value("SELECT CONCAT_WS(' ', c.Version, a.MatriculaAeronave, a.NumeroGuia) FROM CartaPorteTransporteAereoGDT a JOIN ComplementoCartaPorteGDT c ON c.num_doc = a.CartaPorteId"))
        ' The rail leg of the 3.1 invoice is joined to its right-of-way detail and to its car,
        ' which must point at both the rail leg and the same complement.
        Assert.Equal("3.1 TS01 CDP001 KCSM310001 23500.000", Value("SELECT CONCAT_WS(' ', c.Version, f.TipoDeServicio, fd.TipoDerechoDePaso, k.MatriculaCarro, kd.PesoNetoMercancia) " &
                     "FROM CartaPorteTransporteFerroviarioGDT f JOIN ComplementoCartaPorteGDT c ON c.num_doc = f.CartaPorteId JOIN CartaPorteTransporteFerroviarioGDTDET fd ON fd.parent_row_guid = f.row_guid " &
                     "JOIN CartaPorteTransporteFerroviarioCarroGDT k ON k.TransporteFerroviarioId = f.num_doc AND k.CartaPorteId = c.num_doc JOIN CartaPorteTransporteFerroviarioCarroGDTDET kd ON kd.parent_row_guid = k.row_guid"))
        ' Trailers of both maritime legs, ordered by detail number so the 3.0 trailer comes first.
        Assert.Equal("3.0 CTR003 REM300001,3.1 CTR004 REM310001", Value("SELECT GROUP_CONCAT(CONCAT_WS(' ', c.Version, d.SubTipoRemCCP, d.PlacaCCP) ORDER BY d.num_det) FROM CartaPorteRemolqueCCPGDTDET d " &
                     "JOIN CartaPorteTransporteMaritimoGDT t ON t.row_guid = d.parent_row_guid JOIN ComplementoCartaPorteGDT c ON c.num_doc = t.CartaPorteId"))
        Assert.Equal("1.0 ARR090909ST1", Value("SELECT CONCAT_WS(' ', c.Version, p.RFC) FROM CartaPortePropietarioGDT p JOIN ComplementoCartaPorteGDT c ON c.num_doc = p.CartaPorteId"))
        ' Once the import succeeds, nothing is left pending.
        Assert.Equal(0, import.getCantFaltxImport(eModuleName.GUARDATA))
    End Sub
End Class
