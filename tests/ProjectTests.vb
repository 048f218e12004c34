Imports System.Data.SqlClient
Imports System.IO
Imports ImportacionCartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.Classes
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>Project selection [ProjectId=N]: Projects.sys beside the program, and an option run by
''' CLS_Execute on project N's database.</summary>
Public Class ProjectTests
    Implements IDisposable

    Private ReadOnly m_File As String = Path.Combine(TestDatabase.Folder, "Projects.sys")

    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(m_File)
        TestDatabase.LoadConfig()
    End Sub

    ''' <summary>Projects 1 to 3; project 2 on database Db.</summary>
    Private Sub WriteProjects(Db As String)
        File.WriteAllLines(m_File, {"[ProjectId=1]", "ConfigurationName=uno", "EbookDatabase=" & TestDatabase.Name,
            "[ProjectId=2]", "ConfigurationName=dos", "PasswordServer=localhost", "PasswordUser=icp", "PasswordPassword=icp",
            "EbookDatabase=" & Db, "PasswordDatabase=" & Db, "EstuderDatabase=" & Db,
            "[ProjectId=3]", "ConfigurationName=tres", "EbookDatabase=otra", "PasswordUser=otro"})
    End Sub

    <Fact>
    Public Sub OptionRunsOnTheProjectsDatabase()
        ' Project 2: a database of its own, verified (CHK), with one SAT invoice.
        Dim db = TestDatabase.Reset("project")
        TestDatabase.Shell($"mysql -uroot {db} < ""{Path.Combine(TestDatabase.RepoRoot, "stubs", "db", "modules.sql")}""")
        Environment.CurrentDirectory = TestDatabase.Folder
        gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("ADMIN")
        Call New CLS_CHK_BAL().ExecuteAssemblyBookStructure()
        Const UUID = "A1B2C3D4-1000-4E5F-8A9B-0C1D2E3F4A10"
        SqlHelper.ExecuteNonQuery("INSERT INTO GMAESTRASAT (UUIDSAT, XMLSAT, TIPOCOMPROBANTESAT) VALUES (@uuid, @xml, 'TRASLADO')", CONFIG.SystemConnectionString,
            New SqlParameter("@uuid", UUID), New SqlParameter("@xml", File.ReadAllText(Path.Combine(TestDatabase.Folder, "data", "cp10_autotransporte.xml"))))
        TestDatabase.LoadConfig()
        WriteProjects(db)

        Dim r = New CLS_Execute().ExecuteOption("1", "ADMIN ADMIN ICAD [ProjectId=2]", TestDatabase.Folder)

        Assert.True(r.OK, r.Description)
        Assert.EndsWith("database=" & db, CONFIG.SystemConnectionString)
        Assert.Equal(UUID, SqlHelper.ExecuteScalar("SELECT UUID FROM ControlImportacionSAT WHERE EsCartaPorte = 1", CONFIG.SystemConnectionString))
    End Sub

    ''' <summary>A host's run with a project that is in no Projects.sys (and the licence service refuses), or whose database can't
    ''' be reached, answers the message as a failure.</summary>
    <Fact>
    Public Sub UnknownOrUnreachableProjectIsAFailedAnswer()
        WriteProjects(TestDatabase.Name)
        Dim r = New CLS_Execute().ExecuteOption("1", "ADMIN ADMIN ICAD [ProjectId=9]", TestDatabase.Folder)
        Assert.Equal({"False", "No fue posible encontrar al proyecto [9] especificado en el Projects.sys"}, {r.OK.ToString(), r.Description})
        r = New CLS_Execute().ExecuteOption("1", "ADMIN ADMIN ICAD [ProjectId=3]", TestDatabase.Folder)
        Assert.Equal({"False", "No fue posible contectarse al proyecto especificado: 3"}, {r.OK.ToString(), r.Description})
    End Sub
End Class
