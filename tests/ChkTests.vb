' Exercises the table verification against real databases. Each test builds a fresh database with
' TestDatabase.Reset, optionally loads the modules' SQL and logs in ADMIN. It then runs
' CLS_CHK_BAL or CLS_AuditaNet and reads the written books, routines and configuration rows back
' through CONFIG, which Reset has redirected. The database and the login must exist before a
' verification run.
Imports ImportacionCartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>The table verification: CHK (CLS_CHK_BAL of ImportacionCartaPorteCoreBusines) and one module alone (CHKA, CLS_AuditaNet).
''' Each test has a database of its own.</summary>
Public Class ChkTests
    Implements IDisposable

    Public Sub New()
        TestDatabase.Ensure()
        ' The verification writes its images into the current directory.
        Environment.CurrentDirectory = TestDatabase.Folder
    End Sub

    ''' <summary>
    ''' Reloading the default folder points CONFIG back at the shared database after Reset moved it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestDatabase.LoadConfig()
    End Sub

    ''' <summary>A new database, with the three modules installed or not, and ADMIN logged in.</summary>
    Private Shared Function NewDatabase(Suffix As String, Modules As Boolean) As String
        Dim db = TestDatabase.Reset(Suffix)
        ' Skipping the modules' SQL gives the database that ChkWithoutModulesInstallsNoMenu
        ' expects to get no menu or module books.
        If Modules Then InstallModules(db)
        ' Verification runs read this global user; FailingStepRollsBack clears it to make a run
        ' fail midway.
        gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("ADMIN")
        Return db
    End Function

    Private Shared Sub InstallModules(Db As String)
        ' Shell throws with mysql's output on a non-zero exit, so a broken import fails here
        ' rather than in a later assertion.
        TestDatabase.Shell($"mysql -uroot {Db} < ""{IO.Path.Combine(TestDatabase.RepoRoot, "stubs", "db", "modules.sql")}""")
    End Sub

    Private Shared Function Count(Sql As String) As Integer
        Return Convert.ToInt32(SqlHelper.ExecuteScalar(Sql, CONFIG.SystemConnectionString))
    End Function

    ''' <summary>Rows of the menu, ribbon, reports, subsets, buttons, layouts, attachments and procedures.</summary>
    Private Shared Function Rows() As Integer()
        ' The last entry is a table plus a WHERE clause appended after FROM, so the eighth count
        ' is the stored routines of the current schema.
        Return {"DBNIVMEN00", "dbRibbonConfiguration", "dbCONF_REPORTES", "dbSubsets", "dbButtons", "dbControlLayouts", "dbFileAttach",
                "information_schema.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE()"}.Select(Function(t) Count("SELECT COUNT(*) FROM " & t)).ToArray()
    End Function

    <Fact>
    Public Sub ChkInstallsEveryModuleOnce()
        ' All three modules are installed before the first run, so every module's books, routines
        ' and configuration rows are expected.
        NewDatabase("chk", True)
        Dim chk As New CLS_CHK_BAL()
        ' A successful run returns 1; ImpCartaPorte turns True here but stays False in
        ' ChkWithoutModulesInstallsNoMenu.
        Assert.Equal(1, chk.ExecuteAssemblyBookStructure())
        Assert.True(chk.ImpCartaPorte)

        Dim book As New CLS_Book()
        For Each bookName In {"CartaPorteUbicacionSAT", "CartaPorteMercanciaGDT", "ComplementoCartaPorteVAL", "CartaPorteDocumentacionAduaneraSAT",
                          "CartaPorteRegimenAduaneroCCPGDT", "CartaPorteRemolqueCCPVAL", "eFact_QRCode", "CFDI_Aduana", "CartaPorteTipoCarro"}
            Assert.True(book.ChkifBookExists(bookName), bookName)
        Next
        For Each procedure In {"usp_GetXMLAUDITANET", "usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_Maestra", "usp_DATOS_MERCANCIAS_VAL", "USP_GetQRCodeSAT", "usp_RPT_GETCOMPROBANTESVAL"}
            Assert.True(SqlHelper.StoreProcedureExists(procedure), procedure)
        Next
        ' Per module: two reports (the .rpt attached to the printed one), one subset with four buttons and one layout.
        Assert.Equal({16, 7, 6, 3, 12, 3, 3}, Rows().Take(7))
        ' All twelve buttons must hang off an existing subset, four per subset.
        Assert.Equal(12, Count("SELECT COUNT(*) FROM dbSubsets s JOIN dbButtons b ON b.IdConfiguracion = s.Id"))
        ' Each of the three subsets needs its own menu option of type SUBSET pointing at it.
        Assert.Equal(3, Count("SELECT COUNT(*) FROM DBNIVMEN00 m JOIN dbSubsets s ON s.Id = m.IDDESTINO00 AND m.TIPO00 = 'SUBSET'"))

        ' A second run must leave all eight counts unchanged, routines included, so nothing gets
        ' duplicated.
        Dim first = Rows()
        Dim again As New CLS_CHK_BAL()
        Assert.Equal(1, again.ExecuteAssemblyBookStructure())
        Assert.Equal(first, Rows())
    End Sub

    <Fact>
    Public Sub ChkAddsAModuleInstalledLater()
        Dim db = NewDatabase("later", True)
        ' With these two book registrations deleted, the first run works on a partially registered
        ' database before modules.sql is loaded again.
        SqlHelper.ExecuteNonQuery("DELETE FROM dbBooks WHERE BookName IN ('gMaestra', 'eFact_ReceivedCFD')", CONFIG.SystemConnectionString)
        Call New CLS_CHK_BAL().ExecuteAssemblyBookStructure()
        InstallModules(db)
        ' The second run must attach what it now finds to the menu and ribbon built by the first
        ' run.
        Call New CLS_CHK_BAL().ExecuteAssemblyBookStructure()

        ' The new modules' options go under the existing "Operativos" item, their ribbon items into the existing "Reportes" group.
        Assert.Equal(3, Count("SELECT COUNT(*) FROM DBNIVMEN00 m JOIN DBNIVMEN00 p ON p.ID = m.IDPADRE00 WHERE m.TIPO00 = 'SUBSET' AND p.OPCION00 = 'Operativos'"))
        Assert.Equal(3, Count("SELECT COUNT(*) FROM dbRibbonConfiguration i JOIN dbRibbonConfiguration g ON g.id = i.ParentId WHERE g.Description = 'Reportes' AND i.MenuOptionId > 0"))
        ' Exactly one top-level menu item shows that the second run reused the existing root.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM DBNIVMEN00 WHERE IDPADRE00 = 0"))
    End Sub

    <Fact>
    Public Sub ChkWithoutModulesInstallsNoMenu()
        NewDatabase("none", False)
        ' A module book registered without its header table is not installed either.
        SqlHelper.ExecuteNonQuery("INSERT INTO dbBooks (BookName, HeaderTable, DetailTable, AssemblyName) VALUES ('gMaestraSAT', '', '', 'AuditaNet')", CONFIG.SystemConnectionString)
        Dim chk As New CLS_CHK_BAL()
        Assert.Equal(1, chk.ExecuteAssemblyBookStructure())

        ' With no module installed, the import flag stays False, yet the catalog versions book is
        ' still created.
        Assert.False(chk.ImpCartaPorte)
        Assert.True(New CLS_Book().ChkifBookExists("CartaPorteCatalogosVersiones"))
        Assert.False(New CLS_Book().ChkifBookExists("CartaPorteUbicacionSAT"))
        ' Menu, ribbon, reports, subsets and buttons stay empty; layouts, attachments and routines
        ' are not checked.
        Assert.Equal({0, 0, 0, 0, 0}, Rows().Take(5))
    End Sub

    <Fact>
    Public Sub ChkaInstallsOnlyAuditaNet()
        ' Modules are installed, but only the AuditaNet verification runs, so the other modules'
        ' books and procedures must stay absent.
        NewDatabase("chka", True)
        Assert.Equal(1, New CLS_AuditaNet().ExecuteAssemblyBookStructure())

        Assert.True(New CLS_Book().ChkifBookExists("CartaPorteUbicacionSAT"))
        Assert.False(New CLS_Book().ChkifBookExists("CartaPorteUbicacionGDT"))
        Assert.True(SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_CartaPorte"))
        Assert.False(SqlHelper.StoreProcedureExists("usp_GetXMLGUARDATA"))
        Assert.Equal(4, Count("SELECT COUNT(*) FROM dbSubsets s JOIN dbButtons b ON b.IdConfiguracion = s.Id WHERE s.Code = 'Subset_ImpCartaPorteSAT'"))
        ' Each button has the icon of its own prompt.
        Assert.Equal(4, Count("SELECT COUNT(*) FROM dbButtons b JOIN dbImages i ON i.Id = b.IconImageId WHERE i.FilePath = b.IconPath"))
        ' Reports CP_IMPORTSAT and ImportacionCartaPorteSAT, one subset and layout, no menu.
        Assert.Equal({0, 0, 2, 1, 4, 1, 1}, Rows().Take(7))
    End Sub

    <Fact>
    Public Sub FailingStepRollsBack()
        NewDatabase("fail", True)
        Call New CLS_AuditaNet().ExecuteAssemblyBookStructure()
        ' Emptying ControlPaginado and dbButtons forces the next run to rewrite them, and the
        ' custom title shows whether the subset row is rewritten.
        SqlHelper.ExecuteNonQuery("DELETE FROM ControlPaginado; DELETE FROM dbButtons; UPDATE dbSubsets SET Title = 'Mio'", CONFIG.SystemConnectionString)

        ' Run again without a logged-in user: the first missing button fails, after the paging rows and the subset were written.
        gUsuario = Nothing
        Assert.ThrowsAny(Of Exception)(Function() New CLS_AuditaNet().ExecuteAssemblyBookStructure())

        ' The paging rows written before the failure are gone again, so the run's writes are
        ' undone together.
        Assert.Equal(0, Count("SELECT COUNT(*) FROM ControlPaginado"))
        ' The subset keeps the title set above, so its update was undone too.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM dbSubsets WHERE Title = 'Mio'"))
    End Sub

    ''' <summary>One invoice (id 1) of each module with its Carta Porte rows, as the import writes them.</summary>
    Private Const Invoice As String =
        "INSERT INTO ComplementoCartaPorte{0} (ComprobanteId, Version) VALUES (1, '3.1');" &
        "INSERT INTO CartaPorteUbicacion{0} (ComprobanteId, TipoUbicacion, RFC) VALUES (1, 'ORIGEN', 'AAA010101AAA'), (1, 'DESTINO', 'BBB010101BBB');" &
        "INSERT INTO CartaPorteMercancia{0} (row_guid, ComprobanteId, Descripcion) VALUES ('m1', 1, 'Tornillos');" &
        "INSERT INTO CartaPortePedimentos{0} (row_guid) VALUES ('m1');" &
        "INSERT INTO CartaPortePedimentos{0}DET (num_doc, parent_row_guid, Pedimento) VALUES (LAST_INSERT_ID(), 'm1', '23  43  3807  3000001');" &
        "INSERT INTO CartaPorteGuiasIdentificacion{0} (row_guid) VALUES ('m1');" &
        "INSERT INTO CartaPorteGuiasIdentificacion{0}DET (num_doc, parent_row_guid, NumeroGuiaIdentificacion) VALUES (LAST_INSERT_ID(), 'm1', 'G-1');" &
        "INSERT INTO CartaPorteAutoTransporteFederal{0} (ComprobanteId, PlacaVM) VALUES (1, 'ABC1234');" &
        "INSERT INTO CartaPorteAutoTransporteFederal{0}DET (num_doc, SubTipoRemolque, Placa) VALUES (LAST_INSERT_ID(), 'CTR004', 'REM01');" &
        "INSERT INTO CartaPorteOperador{0} (ComprobanteId, RFC, Nombre) VALUES (1, 'OPE010101AAA', 'Operador');" &
        "INSERT INTO eFact_QRCode (IdBook, IdDocumento, CadenaQR) VALUES ({1}, 1, 'https://verificacfdi.facturaelectronica.sat.gob.mx');"

    ''' <summary>The module's own invoice tables (header, invoice header and lines).</summary>
    Private Const Masters As String =
        "INSERT INTO GMAESTRASAT (UUIDSAT) VALUES ('U1'); INSERT INTO GCOMPROBANTESATENC (IDMAESTRASAT) VALUES (1);" &
        "INSERT INTO GCOMPROBANTESATENCDET (num_doc, CANTIDADSAT) VALUES (1, 1);" &
        "INSERT INTO GMAESTRA (UUID) VALUES ('U1'); INSERT INTO GCOMPROBANTEENC (IDMAESTRA) VALUES (1); INSERT INTO GCOMPROBANTEENCDET (num_doc, CANTIDAD) VALUES (1, 1);" &
        "INSERT INTO eFact_OperType (Descripcion) VALUES ('Compra'); INSERT INTO eFact_ReceivedCFD (UUID, CFDXML, OperTypeId) VALUES ('U1', '<cfdi:Comprobante/>', 1);" &
        "INSERT INTO eFact_SRecibidas09 (ReceivedCFDId) VALUES (1); INSERT INTO eFact_SRecibidas09DET (num_doc, Cantidad) VALUES (1, 1);"

    <Fact>
    Public Sub ReportProceduresReadTheImportedInvoice()
        NewDatabase("rpt", True)
        Call New CLS_CHK_BAL().ExecuteAssemblyBookStructure()
        ' Each copy of Invoice gets its module suffix for the table names and its own IdBook for
        ' the QR row; LAST_INSERT_ID() ties each DET row to the header just inserted.
        SqlHelper.ExecuteNonQuery(Masters & String.Format(Invoice, "SAT", 99) & String.Format(Invoice, "GDT", 98) & String.Format(Invoice, "VAL", 97), CONFIG.SystemConnectionString)

        ' The backslashes escape the underscores, which LIKE would otherwise treat as
        ' single-character wildcards.
        Dim procedures = SqlHelper.ExecuteDatatable("SELECT ROUTINE_NAME FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE() AND " &
            "(ROUTINE_NAME LIKE 'usp\_RPT%' OR ROUTINE_NAME LIKE 'usp\_DATOS%' OR ROUTINE_NAME LIKE 'USP\_GetQRCode%')", CONFIG.SystemConnectionString).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToList()
        Assert.Equal(38, procedures.Count)
        For Each procedure In procedures
            ' Every procedure is called with invoice id 1 and must return at least one row; its
            ' name is the failure message.
            Assert.True(SqlHelper.ExecuteDatatable($"CALL `{procedure}`(1)", CONFIG.SystemConnectionString).Rows.Count > 0, procedure)
        Next
        Dim goods = SqlHelper.ExecuteDatatable("CALL usp_DATOS_MERCANCIAS_GDT(1)", CONFIG.SystemConnectionString).Rows(0)
        ' Both values come from the detail rows linked through parent_row_guid 'm1' to the goods
        ' row.
        Assert.Equal({"23  43  3807  3000001", "G-1"}, {goods("Pedimentos").ToString(), goods("GuiasIdentificacion").ToString()})
        ' PlacasRemolques is filled from the trailer plate of the AutoTransporteFederal detail
        ' row.
        Assert.Equal("REM01", SqlHelper.ExecuteDatatable("CALL usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_AUTOTRANSPORTE(1)", CONFIG.SystemConnectionString).Rows(0)("PlacasRemolques"))
    End Sub
End Class
