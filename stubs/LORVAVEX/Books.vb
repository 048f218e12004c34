' Stand-in for the LORVAVEX framework's "books": a book is a row of the registry dbBooks
' (Id, BookName, HeaderTable, DetailTable) in the system database plus its MariaDB tables. Header
' tables carry num_doc (auto id) and row_guid; detail tables also num_doc and parent_row_guid.
Imports System.Data.SqlClient
Imports MySqlConnector
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>The columns of a book: header fields and, when it has them, detail fields.</summary>
    Public Class CLS_BookStructure
        Public Property BookName As String
        Public Property AssemblyName As String
        Public ReadOnly Property HeaderFields As New List(Of DataColumn)
        Public ReadOnly Property DetailFields As New List(Of DataColumn)
        ''' <summary>The book keeps detail rows; set by AddDetail, or alone for details with no fields of their own.</summary>
        Public Property HasDetails As Boolean

        Public Sub New(BookName As String, AssemblyName As String)
            Me.BookName = BookName
            Me.AssemblyName = AssemblyName
        End Sub

        Public Function AddHeader(Name As String, DataType As Type) As CLS_BookStructure
            HeaderFields.Add(New DataColumn(Name, DataType))
            Return Me
        End Function

        Public Function AddDetail(Name As String, DataType As Type) As CLS_BookStructure
            DetailFields.Add(New DataColumn(Name, DataType))
            HasDetails = True
            Return Me
        End Function
    End Class

    ''' <summary>Header (and detail) rows of one book, loaded with a filter and saved with Update.</summary>
    Public Class CLS_BookDataset
        Public Property ConnectionString As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        Private ReadOnly m_BookName As String
        Private ReadOnly m_Filter As String
        Private m_HeaderTable As DataTable
        Private m_DetailsTable As DataTable
        Private m_HeaderName As String
        Private m_DetailName As String

        Public Sub New(BookName As String, Filter As String)
            m_BookName = BookName
            m_Filter = Filter
        End Sub

        Public Sub New(BookId As Integer, Filter As String, DetailFilter As String, LoadDetails As Boolean)
            Me.New(CStr(SqlHelper.ExecuteScalar("SELECT BookName FROM dbBooks WHERE Id = @id", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, New SqlParameter("@id", BookId))), Filter)
        End Sub

        Public ReadOnly Property HeaderTable As DataTable
            Get
                Load()
                Return m_HeaderTable
            End Get
        End Property

        Public ReadOnly Property DetailsTable As DataTable
            Get
                Load()
                Return m_DetailsTable
            End Get
        End Property

        Private Sub Load()
            If m_HeaderTable IsNot Nothing Then Return
            Dim book = SqlHelper.ExecuteDatatable("SELECT HeaderTable, DetailTable FROM dbBooks WHERE BookName = @name", ConnectionString, New SqlParameter("@name", m_BookName))
            If book.Rows.Count = 0 Then Throw New Exception(String.Format("No existe el book [{0}].", m_BookName))
            m_HeaderName = book.Rows(0)("HeaderTable").ToString()
            m_DetailName = book.Rows(0)("DetailTable").ToString()
            m_HeaderTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM `{0}` WHERE {1}", m_HeaderName, If(String.IsNullOrWhiteSpace(m_Filter), "1=1", m_Filter)), ConnectionString)
            m_HeaderTable.TableName = m_HeaderName
            If String.IsNullOrEmpty(m_DetailName) Then
                m_DetailsTable = New DataTable()
            Else
                m_DetailsTable = SqlHelper.ExecuteDatatable(String.Format("SELECT d.* FROM `{0}` d JOIN `{1}` h ON h.num_doc = d.num_doc WHERE {2}", m_DetailName, m_HeaderName,
                    If(String.IsNullOrWhiteSpace(m_Filter), "1=1", "h." & m_Filter)), ConnectionString)
            End If
        End Sub

        ''' <summary>Inserts new rows (writing num_doc back), updates changed ones and deletes removed ones.</summary>
        Public Sub Update()
            Load()
            SqlHelper.Run(ConnectionString,
                Function(cmd)
                    Save(cmd, m_HeaderTable, m_HeaderName, "num_doc")
                    If Not String.IsNullOrEmpty(m_DetailName) Then
                        For Each dr As DataRow In m_DetailsTable.Rows
                            If dr.RowState = DataRowState.Added AndAlso m_DetailsTable.Columns.Contains("parent_row_guid") Then
                                Dim parent = m_HeaderTable.Select(String.Format("row_guid = '{0}'", dr("parent_row_guid")))
                                If parent.Length > 0 Then dr("num_doc") = parent(0)("num_doc")
                            End If
                        Next
                        Save(cmd, m_DetailsTable, m_DetailName, "num_det")
                    End If
                    Return 0
                End Function)
        End Sub

        Private Shared Sub Save(cmd As MySqlCommand, Table As DataTable, TableName As String, Key As String)
            cmd.CommandText = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @t"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@t", TableName)
            Dim dbColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using reader = cmd.ExecuteReader()
                While reader.Read()
                    dbColumns.Add(reader.GetString(0))
                End While
            End Using
            Dim columns = Table.Columns.Cast(Of DataColumn).Where(Function(c) dbColumns.Contains(c.ColumnName) AndAlso Not c.ColumnName.Equals(Key, StringComparison.OrdinalIgnoreCase)).ToList()
            For Each dr As DataRow In Table.Rows.Cast(Of DataRow).ToList()
                cmd.Parameters.Clear()
                Select Case dr.RowState
                    Case DataRowState.Added
                        If Table.Columns.Contains("row_guid") AndAlso IsDBNull(dr("row_guid")) Then dr("row_guid") = Guid.NewGuid().ToString()
                        cmd.CommandText = String.Format("INSERT INTO `{0}` ({1}) VALUES ({2})", TableName,
                            String.Join(",", columns.Select(Function(c) "`" & c.ColumnName & "`")), String.Join(",", columns.Select(Function(c, i) "@p" & i)))
                        For i = 0 To columns.Count - 1
                            cmd.Parameters.AddWithValue("@p" & i, dr(columns(i)))
                        Next
                        cmd.ExecuteNonQuery()
                        If Table.Columns.Contains(Key) Then
                            Table.Columns(Key).ReadOnly = False
                            dr(Key) = cmd.LastInsertedId
                        End If
                    Case DataRowState.Modified
                        cmd.CommandText = String.Format("UPDATE `{0}` SET {1} WHERE `{2}` = @key", TableName,
                            String.Join(",", columns.Select(Function(c, i) "`" & c.ColumnName & "` = @p" & i)), Key)
                        For i = 0 To columns.Count - 1
                            cmd.Parameters.AddWithValue("@p" & i, dr(columns(i)))
                        Next
                        cmd.Parameters.AddWithValue("@key", dr(Key))
                        cmd.ExecuteNonQuery()
                    Case DataRowState.Deleted
                        cmd.CommandText = String.Format("DELETE FROM `{0}` WHERE `{1}` = @key", TableName, Key)
                        cmd.Parameters.AddWithValue("@key", dr(Key, DataRowVersion.Original))
                        cmd.ExecuteNonQuery()
                End Select
            Next
            Table.AcceptChanges()
        End Sub
    End Class

    ''' <summary>Base of the installers that create a program's books, procedures, reports and menus.</summary>
    Public MustInherit Class CLS_AssemblyStructure
        Public ReadOnly Property ProgressTable As New DataTable("Progress")

        Public Sub New()
            ProgressTable.Columns.Add("Book", GetType(String))
            ProgressTable.Columns.Add("Estado", GetType(String))
        End Sub

        Public Overridable Function GetAssemblyName() As String
            Return ""
        End Function

        Public Overridable Function GetAssemblyDescription() As String
            Return ""
        End Function

        Public Overridable Function GetAssemblyIcon() As System.Drawing.Image
            Return Nothing
        End Function

        Public Overridable Function GetAssemblyUrl() As String
            Return ""
        End Function

        Public Overridable Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            Return New List(Of CLS_BookStructure)
        End Function

        ''' <summary>Creates or widens every book of GetDefaultBookStruct.</summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim book As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            For Each bookStructure In GetDefaultBookStruct()
                Dim row = ProgressTable.Rows.Add(bookStructure.BookName, "Verificando")
                Dim forced As Boolean
                book.VerifyBookStruct(bookStructure, forced)
                row("Estado") = "Terminado"
            Next
            Return 1
        End Function
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    Public Class CLS_Book
        Private ReadOnly Property ConnectionString As String
            Get
                Return LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        ''' <summary>The book's id, or 0 when it is not installed.</summary>
        Public Function GetId(BookName As String) As Integer
            Dim id = SqlHelper.ExecuteScalar("SELECT Id FROM dbBooks WHERE BookName = @name", ConnectionString, New SqlParameter("@name", BookName))
            Return If(id Is Nothing OrElse IsDBNull(id), 0, Convert.ToInt32(id))
        End Function

        Public Function ChkifBookExists(BookName As String) As Boolean
            Return GetId(BookName) > 0
        End Function

        ''' <summary>Creates the book and its tables, or adds the columns they lack. ForcedUpdate tells whether anything changed.</summary>
        Public Sub VerifyBookStruct(BookStructure As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure, ByRef ForcedUpdate As Boolean)
            Dim detailTable = If(BookStructure.HasDetails, BookStructure.BookName & "DET", "")
            ForcedUpdate = VerifyTable(BookStructure.BookName, BookStructure.HeaderFields, "num_doc INT AUTO_INCREMENT PRIMARY KEY, row_guid VARCHAR(40)")
            If detailTable <> "" Then ForcedUpdate = VerifyTable(detailTable, BookStructure.DetailFields, "num_det INT AUTO_INCREMENT PRIMARY KEY, num_doc INT, row_guid VARCHAR(40), parent_row_guid VARCHAR(40)") Or ForcedUpdate
            If GetId(BookStructure.BookName) = 0 Then
                SqlHelper.ExecuteNonQuery("INSERT INTO dbBooks (BookName, HeaderTable, DetailTable, AssemblyName) VALUES (@name, @name, @detail, @assembly)", ConnectionString,
                    New SqlParameter("@name", BookStructure.BookName), New SqlParameter("@detail", detailTable), New SqlParameter("@assembly", If(BookStructure.AssemblyName, "")))
                ForcedUpdate = True
            End If
        End Sub

        Private Function VerifyTable(TableName As String, Fields As List(Of DataColumn), KeyColumns As String) As Boolean
            Dim existing As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In SqlHelper.ExecuteDatatable("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @t",
                    ConnectionString, New SqlParameter("@t", TableName)).Rows
                existing.Add(r(0).ToString())
            Next
            If existing.Count = 0 Then
                SqlHelper.ExecuteNonQuery(String.Format("CREATE TABLE `{0}` ({1}{2})", TableName, KeyColumns,
                    String.Concat(Fields.Select(Function(f) String.Format(", `{0}` {1}", f.ColumnName, SqlType(f.DataType))))), ConnectionString)
                Return True
            End If
            Dim missing = Fields.Where(Function(f) Not existing.Contains(f.ColumnName)).ToList()
            For Each f In missing
                SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE `{0}` ADD COLUMN `{1}` {2}", TableName, f.ColumnName, SqlType(f.DataType)), ConnectionString)
            Next
            Return missing.Count > 0
        End Function

        Private Shared Function SqlType(DataType As Type) As String
            Select Case Type.GetTypeCode(DataType)
                Case TypeCode.Int16, TypeCode.Int32 : Return "INT NULL"
                Case TypeCode.Int64 : Return "BIGINT NULL"
                Case TypeCode.Decimal : Return "DECIMAL(28,6) NULL"
                Case TypeCode.Double, TypeCode.Single : Return "DOUBLE NULL"
                Case TypeCode.Boolean : Return "TINYINT(1) NULL"
                Case TypeCode.DateTime : Return "DATETIME NULL"
                Case Else
                    Return If(DataType Is GetType(Byte()), "LONGBLOB NULL", "TEXT NULL")
            End Select
        End Function
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    Public Class CLS_MAESTRA
        ''' <summary>The header table of an installed book; Nothing when the book is not installed.</summary>
        Public Function GetHeaderTableName(BookName As String) As String
            Return GetTable(BookName, "HeaderTable")
        End Function

        Public Function GetDetailTableName(BookName As String) As String
            Return GetTable(BookName, "DetailTable")
        End Function

        Private Function GetTable(BookName As String, Column As String) As String
            Dim name = SqlHelper.ExecuteScalar("SELECT " & Column & " FROM dbBooks WHERE BookName = @name", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, New SqlParameter("@name", BookName))
            Return If(name Is Nothing OrElse IsDBNull(name), Nothing, name.ToString())
        End Function
    End Class

End Namespace
