' Checks that verifying the paging book structure and then writing the default paging rows twice
' leaves exactly one ControlPaginado row for each of three modules, each with a positive record
' count.
Imports ImportacionCartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>The control books: the default paging rows.</summary>
Public Class BookTests
    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    <Fact>
    Public Sub DefaultPagingIsWrittenOncePerModule()
        Dim bal As New CLS_ControlPaginado_BAL()
        Dim forced As Boolean
        Dim book As New CLS_Book()
        book.VerifyBookStruct(bal.GetBookStructure("Test"), forced)
        ' The second call must find the rows written by the first one and add none.
        bal.VerifyDefaultPaginado()
        bal.VerifyDefaultPaginado()

        Dim rows = SqlHelper.ExecuteDatatable("SELECT Satelite, Pagina, Registros FROM ControlPaginado ORDER BY Satelite", CONFIG.SystemConnectionString).Rows
        Assert.Equal({"AUDITANET", "GUARDATA", "VALIDANET"}, rows.Cast(Of DataRow).Select(Function(r) r("Satelite").ToString()))
        Assert.True(rows.Cast(Of DataRow).All(Function(r) CDbl(r("Registros")) > 0))
    End Sub
End Class
