Imports System.Data.SqlClient
Imports ImportacionCartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>The section and control books: structures, creation in MariaDB, saving rows.</summary>
Public Class BookTests
    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    ''' <summary>Installs the given structures the way the module classes do.</summary>
    Private Class Installer
        Inherits CLS_AssemblyStructure
        Private ReadOnly m_Books As List(Of CLS_BookStructure)
        Public Sub New(ParamArray Books As CLS_BookStructure())
            m_Books = Books.ToList()
        End Sub
        Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            Return m_Books
        End Function
    End Class

    Private Shared Function Columns(Table As String) As List(Of String)
        Return SqlHelper.ExecuteDatatable("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @t",
            CONFIG.SystemConnectionString, New SqlParameter("@t", Table)).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToList()
    End Function

    <Fact>
    Public Sub SectionStructuresCreateTheirBooks()
        Dim installer As New Installer(New CLS_CartaPorteRegimenAduaneroCCPSAT_BAL().GetBookStructure("Test"),
                                       New CLS_CartaPorteRemolqueCCPSAT_BAL().GetBookStructure("Test"))
        Assert.Equal(1, installer.ExecuteAssemblyBookStructure())

        Assert.True(New CLS_Book().ChkifBookExists("CartaPorteRegimenAduaneroCCPSAT"))
        Assert.Equal({"num_doc", "row_guid", "CartaPorteId", "ComprobanteId", "RegimenAduanero"}, Columns("CartaPorteRegimenAduaneroCCPSAT"))
        ' RemolqueCCP detail rows carry only parent_row_guid, yet the book needs its detail table.
        Assert.Contains("parent_row_guid", Columns("CartaPorteRemolqueCCPSATDET"))
    End Sub

    <Fact>
    Public Sub SectionDatasetSavesRowsAndLinksDetails()
        Dim bal As New CLS_CartaPorteDocumentacionAduaneraSAT_BAL()
        Dim forced As Boolean
        Dim book As New CLS_Book()
        book.VerifyBookStruct(bal.GetBookStructure("Test"), forced)

        ' As the 3.0 goods parser fills it: the header keyed by the goods row_guid, one document under it.
        Dim bds As New CLS_BookDataset(book.GetId(bal.BookName), "num_doc=0", "", True) With {.ConnectionString = CONFIG.SystemConnectionString}
        Dim guid = System.Guid.NewGuid().ToString()
        Dim header = bds.HeaderTable.NewRow()
        header("row_guid") = guid
        bds.HeaderTable.Rows.Add(header)
        Dim detail = bds.DetailsTable.NewRow()
        detail("parent_row_guid") = guid
        detail("TipoDocumento") = "01"
        detail("NumPedimento") = "23  43  3807  3000001"
        bds.DetailsTable.Rows.Add(detail)
        bds.Update()

        Dim numDoc = CInt(header("num_doc"))
        Assert.True(numDoc > 0)
        Assert.Equal(numDoc, CInt(SqlHelper.ExecuteScalar("SELECT num_doc FROM CartaPorteDocumentacionAduaneraSATDET WHERE parent_row_guid = @g",
            CONFIG.SystemConnectionString, New SqlParameter("@g", guid))))
    End Sub

    <Fact>
    Public Sub GdtAndValSectionsNameTheirOwnBooks()
        Assert.Equal("CartaPorteDocumentacionAduaneraGDT", New CLS_CartaPorteDocumentacionAduaneraGDT_BAL().BookName)
        Assert.Equal("CartaPorteRegimenAduaneroCCPVAL", New CLS_CartaPorteRegimenAduaneroCCPVAL_BAL().GetBookStructure("Test").BookName)
    End Sub

    <Fact>
    Public Sub DefaultPagingIsWrittenOncePerModule()
        Dim bal As New CLS_ControlPaginado_BAL()
        Dim forced As Boolean
        Dim book As New CLS_Book()
        book.VerifyBookStruct(bal.GetBookStructure("Test"), forced)
        bal.VerifyDefaultPaginado()
        bal.VerifyDefaultPaginado()

        Dim rows = SqlHelper.ExecuteDatatable("SELECT Satelite, Pagina, Registros FROM ControlPaginado ORDER BY Satelite", CONFIG.SystemConnectionString).Rows
        Assert.Equal({"AUDITANET", "GUARDATA", "VALIDANET"}, rows.Cast(Of DataRow).Select(Function(r) r("Satelite").ToString()))
        Assert.True(rows.Cast(Of DataRow).All(Function(r) CDbl(r("Registros")) > 0))
    End Sub
End Class
