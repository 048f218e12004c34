Imports System.Data.SqlClient
Imports System.IO
Imports ImportacionCartaPorte.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>The program's launch line "USER PASSWORD OPTION [parameter …]" (CLS_MenuExecute, then CLS_MenuOption).</summary>
Public Class StartTests
    Implements IDisposable

    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestDatabase.LoadConfig()
    End Sub

    <Fact>
    Public Sub LaunchLineRunsTheOptionWithoutAWindow()
        Dim db = TestDatabase.Reset("start")
        TestDatabase.Shell($"mysql -uroot {db} < ""{Path.Combine(TestDatabase.RepoRoot, "stubs", "db", "modules.sql")}""")
        ' The SAT control book and its procedure without the verification (004's class; 003 has one of the same name).
        Dim control = Activator.CreateInstance(Type.GetType("ImportacionCartaPorteCore.BusinessLayer.CLS_ControlImportacionSAT_BAL, ImportacionCartaPorteCoreBusines"))
        Call New CLS_Book().VerifyBookStruct(control.GetBookStructure("AuditaNet"), False)
        control.CreateSPValidAndInsert()
        For Each sample In {({"cp10_autotransporte", "A1B2C3D4-1000-4E5F-8A9B-0C1D2E3F4A10"}), ({"sin_cartaporte", "A1B2C3D4-0000-4E5F-8A9B-0C1D2E3F4A00"})}
            SqlHelper.ExecuteNonQuery("INSERT INTO GMAESTRASAT (row_guid, UUIDSAT, XMLSAT, TIPOCOMPROBANTESAT) VALUES (UUID(), @uuid, @xml, 'TRASLADO')", CONFIG.SystemConnectionString,
                New SqlParameter("@uuid", sample(1)), New SqlParameter("@xml", File.ReadAllText(Path.Combine(TestDatabase.Folder, "data", sample(0) & ".xml"))))
        Next

        Dim r = New CLS_MenuExecute().ExecuteOption(Nothing, "ADMIN ADMIN ICAD", Path.Combine(TestDatabase.Folder, db))

        Assert.Null(r.Description)
        Dim rows = SqlHelper.ExecuteDatatable("SELECT UUID, EsCartaPorte, CPImportado FROM CONTROLIMPORTACIONSAT ORDER BY ComprobanteId", CONFIG.SystemConnectionString).Rows
        Assert.Equal({"A1B2C3D4-1000-4E5F-8A9B-0C1D2E3F4A10 True False", "A1B2C3D4-0000-4E5F-8A9B-0C1D2E3F4A00 False False"},
                     rows.Cast(Of DataRow)().Select(Function(x) $"{x(0)} {CBool(x(1))} {CBool(x(2))}"))
    End Sub
End Class
