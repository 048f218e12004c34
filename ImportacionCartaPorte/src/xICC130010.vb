Imports System.IO
Imports CartaPorteCore.BusinessLayer.Catalogos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

''' <summary>
''' Importar Catálogos: the SAT Carta Porte catalog books (CartaPorteCore.BusinessLayer.Catalogos) with
''' their row count and version, and the load of one of them from a CSV file whose first line names the
''' columns. The version is the CSV's file name, kept in the catalog-versions book (Clave = catalog book,
''' Descripcion = version).
''' </summary>
Public Class xICC130010
    Private Const AssemblyName As String = "CartaPorte"
    Private ReadOnly VersionesBook As String = New CLS_CartaPorteCatalogosVersiones_BAL().GetBookStructure(AssemblyName).BookName

    Public Sub New()
        InitializeComponent()
        LoadCatalogs()
    End Sub

    ''' <summary>Fills the list: catalog book, its rows (0 when not installed) and its version.</summary>
    Public Sub LoadCatalogs()
        Dim maestra As New CLS_MAESTRA()
        Dim versiones As New Dictionary(Of String, String)
        If maestra.GetHeaderTableName(VersionesBook) IsNot Nothing Then
            For Each dr As DataRow In New CLS_BookDataset(VersionesBook, "").HeaderTable.Rows
                versiones(dr("Clave").ToString()) = dr("Descripcion").ToString()
            Next
        End If
        Dim table As New DataTable()
        table.Columns.Add("Catalogo", GetType(String))
        table.Columns.Add("Registros", GetType(Integer))
        table.Columns.Add("Version", GetType(String))
        For Each book In GetType(CLS_CartaPorteCatalogosVersiones_BAL).Assembly.GetTypes().
                Where(Function(t) t.Namespace = GetType(CLS_CartaPorteCatalogosVersiones_BAL).Namespace AndAlso Not t.IsAbstract AndAlso t.GetMethod("GetBookStructure") IsNot Nothing).
                Select(Function(t) CType(CObj(Activator.CreateInstance(t)).GetBookStructure(AssemblyName), CLS_BookStructure).BookName).
                Where(Function(n) n <> VersionesBook).OrderBy(Function(n) n)
            Dim headerTable = maestra.GetHeaderTableName(book)
            If headerTable Is Nothing Then
                table.Rows.Add(book, 0, "no instalado")
            Else
                table.Rows.Add(book, SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM `{0}`", headerTable), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString),
                               If(versiones.ContainsKey(book), versiones(book), ""))
            End If
        Next
        CatalogosDataGridView.DataSource = table
    End Sub

    ''' <summary>Replaces the rows of the catalog book with those of the CSV file (columns the book lacks are
    ''' ignored) and records the file name as the catalog's version. Returns the rows loaded.</summary>
    Public Function LoadCatalog(BookName As String, CsvPath As String) As Integer
        Dim catalogo As New CLS_BookDataset(BookName, "")
        For Each dr As DataRow In catalogo.HeaderTable.Rows
            dr.Delete()
        Next
        Dim count = 0
        Using parser As New FileIO.TextFieldParser(CsvPath)
            parser.SetDelimiters(",")
            parser.HasFieldsEnclosedInQuotes = True
            Dim names = parser.ReadFields()
            While Not parser.EndOfData
                Dim values = parser.ReadFields()
                Dim dr = catalogo.HeaderTable.NewRow()
                For i = 0 To Math.Min(names.Length, values.Length) - 1
                    If catalogo.HeaderTable.Columns.Contains(names(i).Trim()) AndAlso values(i) <> "" Then dr(names(i).Trim()) = values(i)
                Next
                catalogo.HeaderTable.Rows.Add(dr)
                count += 1
            End While
        End Using
        catalogo.Update()

        Dim versiones As New CLS_BookDataset(VersionesBook, "")
        Dim version = versiones.HeaderTable.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) r("Clave").ToString() = BookName)
        If version Is Nothing Then
            version = versiones.HeaderTable.NewRow()
            version("Clave") = BookName
            versiones.HeaderTable.Rows.Add(version)
        End If
        version("Descripcion") = Path.GetFileName(CsvPath)
        versiones.Update()
        Return count
    End Function

    Private Sub CargarButton_Click(sender As Object, e As EventArgs) Handles CargarButton.Click
        If CatalogosDataGridView.CurrentRow Is Nothing Then Return
        Dim book = CatalogosDataGridView.CurrentRow.Cells("Catalogo").Value.ToString()
        If CsvOpenFileDialog.ShowDialog(Me) <> DialogResult.OK Then Return
        Try
            Dim count = LoadCatalog(book, CsvOpenFileDialog.FileName)
            LoadCatalogs()
            MessageBox.Show(String.Format("Se cargaron {0} registros en {1}.", count, book), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
