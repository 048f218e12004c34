Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>The interfaces settings form of the invoicing satellite (C#).</summary>
Public Class SatelitesFacturakTests
    ''' <summary>
    ''' Ensure loads CONFIG on the first test, which CLS_Book and the form depend on.
    ''' </summary>
    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    ''' <summary>
    ''' PerformStoreProcedureConfigForm creates the book InterfazStoreProcCfg and opens its one document
    ''' in xEBC110014; a timer on the dialog's thread notes what the dialog was given and closes it.
    ''' </summary>
    <Fact>
    Public Sub StoreProcedureSettingsOpenTheBooksOneDocument()
        Dim book As New CLS_Book()
        ' Before the form runs, GetId answers 0: the book doesn't exist yet.
        Assert.Equal(0, book.GetId("InterfazStoreProcCfg"))
        ' Written on the window thread and read only after Join.
        Dim shownBookId, shownDocument As Integer
        Dim ui As New Thread(
            Sub()
                ' The form and the timer are created on this STA thread, so the timer ticks inside
                ' the dialog's modal loop and both are disposed when the method returns.
                Using form As New xFEC640110(), timer As New Windows.Forms.Timer With {.Interval = 200}
                    AddHandler timer.Tick,
                        Sub()
                            For Each open In Application.OpenForms.Cast(Of Form)().ToList()
                                ' Only xEBC110014 has its book and document recorded; every open
                                ' window is closed, whatever its type.
                                Dim dialog = TryCast(open, xEBC110014)
                                If dialog IsNot Nothing Then shownBookId = dialog.BookId : shownDocument = dialog.DocumentNumber
                                open.Close()
                            Next
                        End Sub
                    timer.Start()
                    ' The private method is called through reflection; it returns once the timer
                    ' has closed the dialog it opened.
                    GetType(xFEC640110).GetMethod("PerformStoreProcedureConfigForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
                End Using
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(60000), "the settings dialog did not close")

        ' A value still at zero means no xEBC110014 was ever open when the timer ticked.
        Assert.True(shownBookId > 0, "xEBC110014 was not shown")
        Assert.Equal(book.GetId("InterfazStoreProcCfg"), shownBookId)
        Dim documents = SqlHelper.ExecuteDatatable("SELECT num_doc FROM InterfazStoreProcCfg", CONFIG.SystemConnectionString)
        ' The method created exactly one document, and the dialog was opened on that document.
        Assert.Equal(1, documents.Rows.Count)
        Assert.Equal(CInt(documents.Rows(0)("num_doc")), shownDocument)
    End Sub
End Class
