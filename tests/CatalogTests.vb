' Drives the catalog form against the shared test database. The constructor makes sure the catalog
' book and its versions book exist, Csv writes sample files, and each test loads them through
' LoadCatalog before reading the stored rows and the version record back.
Imports System.IO
Imports System.Windows.Forms
Imports CartaPorteCore.BusinessLayer.Catalogos
Imports ImportacionCartaPorte
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>The catalog form xICC130010 (ICAK): loading a catalog book from a CSV file.</summary>
Public Class CatalogTests
    Public Sub New()
        TestDatabase.Ensure()
        Call New CLS_Book().VerifyBookStruct(New CLS_TipoPermiso_BAL().GetBookStructure("CartaPorte"), False)
        Call New CLS_Book().VerifyBookStruct(New CLS_CartaPorteCatalogosVersiones_BAL().GetBookStructure("CartaPorte"), False)
    End Sub

    ''' <summary>
    ''' The file name, not the path, becomes the catalog version that the tests check.
    ''' </summary>
    Private Shared Function Csv(Name As String, ParamArray Lines As String()) As String
        Dim file = Path.Combine(Path.GetTempPath(), Name)
        IO.File.WriteAllLines(file, Lines)
        Return file
    End Function

    Private Shared Function ListRow(Form As xICC130010, Book As String) As DataRow
        ' Reads the grid's bound DataTable rather than the database, so it sees what the form last
        ' loaded; indexing (0) throws when the catalog has no row in the list.
        Return CType(CType(Form.Controls("CatalogosDataGridView"), DataGridView).DataSource, DataTable).Select("Catalogo = '" & Book & "'")(0)
    End Function

    <Fact>
    Public Sub CsvRowsLandInTheBookAndTheListShowsCountAndVersion()
        ' The quoted description contains a comma and must arrive as one field.
        Dim file = Csv("catTipoPermiso_2021.csv", "Clave,Descripcion,FechaInicioVigencia",
                       "TPAF01,""Autotransporte Federal de carga general, nacional"",01/06/2021", "TPAF02,Transporte privado de carga,01/06/2021")
        Using frm As New xICC130010()
            ' The header line is not counted, so two data lines give 2.
            Assert.Equal(2, frm.LoadCatalog("CartaPorteTipoPermiso", file))
            frm.LoadCatalogs()
            Assert.Equal(2, ListRow(frm, "CartaPorteTipoPermiso")("Registros"))
            Assert.Equal("catTipoPermiso_2021.csv", ListRow(frm, "CartaPorteTipoPermiso")("Version"))
        End Using
        Dim rows = New CLS_BookDataset("CartaPorteTipoPermiso", "").HeaderTable.Rows
        Assert.Equal("Autotransporte Federal de carga general, nacional", rows(0)("Descripcion"))
        Assert.Equal("TPAF02", rows(1)("Clave"))
    End Sub

    <Fact>
    Public Sub ReloadReplacesTheRowsAndTheVersion()
        Using frm As New xICC130010()
            frm.LoadCatalog("CartaPorteTipoPermiso", Csv("tp_v1.csv", "Clave,Descripcion", "A,uno", "B,dos"))
            ' Loading a second file replaces the earlier rows and version rather than appending to
            ' them.
            frm.LoadCatalog("CartaPorteTipoPermiso", Csv("tp_v2.csv", "Clave,Descripcion", "C,tres"))
        End Using
        Assert.Equal({"C"}, New CLS_BookDataset("CartaPorteTipoPermiso", "").HeaderTable.Rows.Cast(Of DataRow).Select(Function(r) r("Clave").ToString()))
        Assert.Equal({"tp_v2.csv"}, New CLS_BookDataset("CartaPorteCatalogosVersiones", "Clave = 'CartaPorteTipoPermiso'").HeaderTable.Rows.Cast(Of DataRow).Select(Function(r) r("Descripcion").ToString()))
    End Sub
End Class
