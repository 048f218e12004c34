Imports System.IO
Imports LORVAVEX.PROCNASA.GLOBAL

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Creates the test run's own MariaDB database once (stubs/db/setup) and points CONFIG at it.
''' The database name comes from ICP_TEST_DB (default icp_test).
''' </summary>
Public Module TestDatabase
    Private m_Ready As Boolean

    Public ReadOnly Property Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Property RepoRoot As String = Path.GetFullPath(Path.Combine(Folder, "..", "..", ".."))
    Public ReadOnly Property Name As String = If(Environment.GetEnvironmentVariable("ICP_TEST_DB"), "icp_test")

    Public Sub Ensure()
        If m_Ready Then Return
        Shell($"mysql -uroot -e ""DROP DATABASE IF EXISTS {Name}""")
        Shell($"bash ""{Path.Combine(RepoRoot, "stubs", "db", "setup")}"" {Name} ""{Folder}""")
        LoadConfig()
        m_Ready = True
    End Sub

    Public Sub LoadConfig(Optional ConfigFolder As String = Nothing)
        CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99("LORVAVEX", If(ConfigFolder, Folder))
        CONFIG.Read()
    End Sub

    ''' <summary>Sets up a new, empty database Name_Suffix and points CONFIG at it (LoadConfig() points it back); returns its name.</summary>
    Public Function Reset(Suffix As String) As String
        Dim db = Name & "_" & Suffix
        Shell($"mysql -uroot -e ""DROP DATABASE IF EXISTS {db}""")
        Shell($"bash ""{Path.Combine(RepoRoot, "stubs", "db", "setup")}"" {db} ""{Path.Combine(Folder, db)}""")
        LoadConfig(Path.Combine(Folder, db))
        Return db
    End Function

    Public Sub Shell(Command As String)
        Dim p = Process.Start(New ProcessStartInfo("bash", "-c '" & Command.Replace("'", "'\''") & "'") With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        Dim err = p.StandardError.ReadToEnd() & p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception(Command & ": " & err)
    End Sub
End Module
