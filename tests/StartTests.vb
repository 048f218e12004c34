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
        ' Reset points CONFIG at a new database of its own.
        Dim db = TestDatabase.Reset("start")
        TestDatabase.Shell($"mysql -uroot {db} < ""{Path.Combine(TestDatabase.RepoRoot, "stubs", "db", "modules.sql")}""")
        ' The SAT control book and its procedure without the verification (ImportacionCartaPorteCoreBusines' class; ImportacionCartaPorteCore has one of the same name).
        Dim control = Activator.CreateInstance(Type.GetType("ImportacionCartaPorteCore.BusinessLayer.CLS_ControlImportacionSAT_BAL, ImportacionCartaPorteCoreBusines"))
        ' control is an Object, so GetBookStructure, VerifyBookStruct's argument and
        ' CreateSPValidAndInsert are bound at run time; the False argument is the one that leaves
        ' the verification out.
        Call New CLS_Book().VerifyBookStruct(control.GetBookStructure("AuditaNet"), False)
        control.CreateSPValidAndInsert()
        ' Each pair holds a sample file name and the UUID to store it under.
        For Each sample In {({"cp10_autotransporte", "A1B2C3D4-1000-4E5F-8A9B-0C1D2E3F4A10"}), ({"sin_cartaporte", "A1B2C3D4-0000-4E5F-8A9B-0C1D2E3F4A00"})}
            ' row_guid is filled by the database's UUID() here rather than left to a default.
            SqlHelper.ExecuteNonQuery("INSERT INTO GMAESTRASAT (row_guid, UUIDSAT, XMLSAT, TIPOCOMPROBANTESAT) VALUES (UUID(), @uuid, @xml, 'TRASLADO')", CONFIG.SystemConnectionString,
                New SqlParameter("@uuid", sample(1)), New SqlParameter("@xml", File.ReadAllText(Path.Combine(TestDatabase.Folder, "data", sample(0) & ".xml"))))
        Next

        ' Launched from the new database's folder, so the option reads that database's
        ' configuration.
        Dim r = New CLS_MenuExecute().ExecuteOption(Nothing, "ADMIN ADMIN ICAD", Path.Combine(TestDatabase.Folder, db))

        ' An option run from the launch line with no window answers with no description.
        Assert.Null(r.Description)
        Dim rows = SqlHelper.ExecuteDatatable("SELECT UUID, EsCartaPorte, CPImportado FROM CONTROLIMPORTACIONSAT ORDER BY ComprobanteId", CONFIG.SystemConnectionString).Rows
        ' The Carta Porte sample is flagged and not imported; the one without the complement is
        ' flagged neither.
        Assert.Equal({"A1B2C3D4-1000-4E5F-8A9B-0C1D2E3F4A10 True False", "A1B2C3D4-0000-4E5F-8A9B-0C1D2E3F4A00 False False"},
                     rows.Cast(Of DataRow)().Select(Function(x) $"{x(0)} {CBool(x(1))} {CBool(x(2))}"))
    End Sub

    ''' <summary>The import form (ICAL, Iniciar) and ICAP when the SAT control step fails (its procedure is there, the master
    ''' table is not): the error is shown, not the closing message.</summary>
    <Fact>
    Public Sub FailedImportStepIsShown()
        ' No module script is loaded here, so the master table the control step needs is missing.
        Dim db = TestDatabase.Reset("fallo")
        Dim control = Activator.CreateInstance(Type.GetType("ImportacionCartaPorteCore.BusinessLayer.CLS_ControlImportacionSAT_BAL, ImportacionCartaPorteCoreBusines"))
        control.CreateSPValidAndInsert()
        Dim folder = Path.Combine(TestDatabase.Folder, db)

        Dim shown As New List(Of String)
        ' Set on the first tick that sees the import form, so Iniciar is clicked only once.
        Dim started = False
        RunShowing(folder, "ADMIN ADMIN ICAL",
                   Function(window)
                       If TypeOf window Is ImportacionCartaPorte.ImportCartaPorteForm Then
                           ' On later ticks the form stays open until a message has been recorded;
                           ' then it is closed.
                           If started Then Return shown.Count > 0
                           started = True
                           ' The controls are gathered breadth-first, since the Iniciar button can
                           ' sit inside nested containers.
                           Dim all As New List(Of Windows.Forms.Control) From {window}
                           Dim i = 0
                           While i < all.Count
                               all.AddRange(all(i).Controls.Cast(Of Windows.Forms.Control)())
                               i += 1
                           End While
                           ' Set on the window thread before the click, so the handler's awaited
                           ' continuations are posted back to this form.
                           Threading.SynchronizationContext.SetSynchronizationContext(New WindowContext(window))
                           all.OfType(Of Windows.Forms.Button)().First(Function(b) b.Text = "Iniciar").PerformClick()
                           ' Returning False keeps the form open while its steps run.
                           Return False
                       End If
                       shown.Add(window.Text & ": " & MessageText(window))
                       Return True
                   End Function)
        ' Single also asserts that exactly one message box appeared.
        Assert.StartsWith("Error: ", shown.Single())
        Assert.Contains("doesn't exist", shown.Single())

        shown.Clear()
        RunShowing(folder, "ADMIN ADMIN ICAP", Function(window)
                                                    shown.Add(MessageText(window))
                                                    Return True
                                                End Function)
        Assert.Contains("doesn't exist", shown.Single())
    End Sub

    ''' <summary>Runs the form's awaited steps on its own thread: Mono's WinForms context posts them to the first thread of the
    ''' process that made a control, which here is another test's.</summary>
    Private Class WindowContext
        Inherits Threading.SynchronizationContext
        Private ReadOnly m_Window As Windows.Forms.Form

        Public Sub New(Window As Windows.Forms.Form)
            m_Window = Window
        End Sub

        ''' <summary>
        ''' Post queues the callback on the window's thread with BeginInvoke; Send is not overridden
        ''' and keeps the base behaviour.
        ''' </summary>
        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            m_Window.BeginInvoke(d, state)
        End Sub
    End Class
End Class
