' Stand-in for the LORVAVEX framework's company data (the eFact_CompanyInfo book: CLS_CompaniaBAL /
' CLS_CompaniaInfo) and its one-document form of a book, xEBC110014: the book's header fields of
' one document as editable text fields, saved to the book through CLS_BookDataset.
Imports System.Drawing
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_CompaniaInfo
        ''' <summary>The num_doc of the company's document in the eFact_CompanyInfo book.</summary>
        Public Property Id As Integer
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_CompaniaBAL
        ''' <summary>The company's document of the eFact_CompanyInfo book; Nothing when the book or the document is not there.</summary>
        Public Function GetCompaniaInfo() As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
            Dim table = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_CompanyInfo")
            If table Is Nothing Then Return Nothing
            Dim id = SqlHelper.ExecuteScalar(String.Format("SELECT MIN(num_doc) FROM `{0}`", table), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            If id Is Nothing OrElse IsDBNull(id) Then Return Nothing
            Return New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo With {.Id = Convert.ToInt32(id)}
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.WinForms.eBook
    ''' <summary>One document of a book (a new one when DocumentNumber is 0): a label and a text box per header field.</summary>
    Public Class xEBC110014
        Inherits Form

        Public Property BookId As Integer
        Public Property DocumentNumber As Integer
        Public Property OnlyOneDocument As Boolean
        Public Property UrlDocumentation As String

        Private m_Dataset As CLS_BookDataset
        Private m_Row As DataRow
        Private ReadOnly m_Fields As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .ColumnCount = 2, .Padding = New Padding(8)}
        Private ReadOnly m_Status As New Label With {.AutoSize = True, .Margin = New Padding(8, 10, 8, 0)}

        Public Sub New()
            Text = "Documento"
            Size = New Size(560, 480)
            StartPosition = FormStartPosition.CenterScreen
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft}
            Dim closeButton As New Button With {.Text = "Cerrar"}
            Dim saveButton As New Button With {.Text = "Guardar"}
            AddHandler closeButton.Click, Sub() Close()
            AddHandler saveButton.Click, Sub() Guardar()
            buttons.Controls.AddRange({closeButton, saveButton, m_Status})
            Controls.Add(m_Fields)
            Controls.Add(buttons)
            CancelButton = closeButton
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            m_Dataset = New CLS_BookDataset(BookId, "num_doc=" & DocumentNumber, "", False)
            Dim table = m_Dataset.HeaderTable
            If table.Rows.Count = 0 Then
                m_Row = table.NewRow()
                table.Rows.Add(m_Row)
            Else
                m_Row = table.Rows(0)
            End If
            Text = table.TableName
            For Each column As DataColumn In table.Columns
                If column.ColumnName.Equals("num_doc", StringComparison.OrdinalIgnoreCase) OrElse column.ColumnName.Equals("row_guid", StringComparison.OrdinalIgnoreCase) OrElse
                    column.DataType Is GetType(Byte()) Then Continue For
                m_Fields.Controls.Add(New Label With {.Text = column.ColumnName, .AutoSize = True, .Margin = New Padding(3, 6, 3, 0)})
                m_Fields.Controls.Add(New TextBox With {.Name = column.ColumnName, .Text = m_Row(column).ToString(), .Width = 340, .Tag = column})
            Next
        End Sub

        ''' <summary>Writes the text boxes into the document and saves it; a new document takes its num_doc.</summary>
        Private Sub Guardar()
            Try
                For Each box In m_Fields.Controls.OfType(Of TextBox)()
                    Dim column = CType(box.Tag, DataColumn)
                    m_Row(column) = If(box.Text = "" AndAlso column.DataType IsNot GetType(String), DBNull.Value, CObj(box.Text))
                Next
                m_Dataset.Update()
                DocumentNumber = Convert.ToInt32(m_Row("num_doc"))
                m_Status.Text = String.Format("Documento {0} guardado.", DocumentNumber)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
    End Class
End Namespace
