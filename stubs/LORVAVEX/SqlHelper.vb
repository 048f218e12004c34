' Stand-in for the LORVAVEX framework's data access (PROCNASA/EVRERA SqlHelper and
' CLS_CHKConnections) over MariaDB through MySqlConnector. The given T-SQL is rewritten for
' MariaDB only in the idioms the given SQL uses.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace LORVAVEX.PROCNASA.Clases
    ''' <summary>One connection and transaction per connection string, opened on first use.</summary>
    Public Class CLS_CHKConnections
        Public ReadOnly Property Transactions As Dictionary(Of String, MySqlTransaction)

        Public Sub StartConnectionsAndTransactions()
            _Transactions = New Dictionary(Of String, MySqlTransaction)
            GetTransaction(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Sub

        Friend Function GetTransaction(ConnectionString As String) As MySqlTransaction
            If _Transactions Is Nothing Then Return Nothing
            Dim cs = LORVAVEX.PROCNASA.DataAccess.SqlHelper.Prepare(ConnectionString)
            Dim tx As MySqlTransaction = Nothing
            If Not _Transactions.TryGetValue(cs, tx) Then
                Dim conn As New MySqlConnection(cs)
                conn.Open()
                ' MariaDB commits implicitly on CREATE/ALTER; with autocommit off the statements after one stay in a transaction.
                Call New MySqlCommand("SET autocommit = 0", conn).ExecuteNonQuery()
                tx = conn.BeginTransaction()
                _Transactions.Add(cs, tx)
            End If
            Return tx
        End Function

        Public Sub CloseWithCommit()
            Close(True)
        End Sub

        Public Sub CloseWithRollBack()
            Close(False)
        End Sub

        Private Sub Close(Commit As Boolean)
            If _Transactions Is Nothing Then Return
            For Each tx In _Transactions.Values
                Dim conn = tx.Connection
                If Commit Then tx.Commit() Else tx.Rollback()
                conn.Close()
            Next
            _Transactions = Nothing
        End Sub
    End Class
End Namespace

Namespace LORVAVEX.EVRERA.Clases
    Public Class CLS_CHKConnections
        Inherits LORVAVEX.PROCNASA.Clases.CLS_CHKConnections
    End Class
End Namespace

Namespace LORVAVEX.PROCNASA.DataAccess
    Public Class SqlHelper
        Public Shared Property CHKConnections As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections

        Friend Shared Function Prepare(ConnectionString As String) As String
            Dim b As New MySqlConnectionStringBuilder(ConnectionString) With {
                .AllowUserVariables = True, .GuidFormat = MySqlGuidFormat.None, .SslMode = MySqlSslMode.None,
                .CharacterSet = "utf8mb4", .DefaultCommandTimeout = 900, .ConvertZeroDateTime = True}
            Return b.ConnectionString
        End Function

        ''' <summary>Runs Work on a command bound to the open CHKConnections transaction, else on a connection of its own.</summary>
        Friend Shared Function Run(Of T)(ConnectionString As String, Work As Func(Of MySqlCommand, T)) As T
            Dim tx = If(CHKConnections Is Nothing, Nothing, CHKConnections.GetTransaction(ConnectionString))
            If tx IsNot Nothing Then
                Using cmd As New MySqlCommand() With {.Connection = tx.Connection, .Transaction = tx}
                    Return Work(cmd)
                End Using
            End If
            Using conn As New MySqlConnection(Prepare(ConnectionString))
                conn.Open()
                Using cmd = conn.CreateCommand()
                    Return Work(cmd)
                End Using
            End Using
        End Function

        Private Shared Function Command(cmd As MySqlCommand, Sql As String, Parameters As SqlParameter()) As MySqlCommand
            cmd.CommandText = ToMariaDb(Sql)
            cmd.CommandTimeout = 900
            If Parameters IsNot Nothing Then
                For Each p In Parameters
                    cmd.Parameters.AddWithValue(p.ParameterName, If(p.Value, DBNull.Value))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>T-SQL idioms of the given SQL, written for MariaDB.</summary>
        Public Shared Function ToMariaDb(Sql As String) As String
            Const O = RegexOptions.IgnoreCase
            Sql = Regex.Replace(Sql, "\bALTER\s+PROCEDURE\s+([\w`\[\]\.]+)", "DROP PROCEDURE IF EXISTS $1; CREATE PROCEDURE $1", O)
            Sql = Regex.Replace(Sql, "\bdeclare\s+(@\w+)\s+[^;]*;", "SET $1 = NULL;", O)
            Sql = Regex.Replace(Sql, "\bselect\s+top\s+(\d+)\s+([^;]*)", "select $2 LIMIT $1", O)
            Sql = Regex.Replace(Sql, "\bselect\s+(@\w+)\s*=(?!=)", "select $1 :=", O)
            Sql = Regex.Replace(Sql, "\bISNULL\s*\(", "IFNULL(", O)
            Sql = Regex.Replace(Sql, "\bif\s+([^\r\n]+?)\s+begin\b(.*?)\bend\b", "IF $1 THEN $2 END IF;", O Or RegexOptions.Singleline)
            Sql = Regex.Replace(Sql, "\[(\w+)\]", "`$1`")
            Return Sql
        End Function

        Public Shared Function VerifyDatabaseConnection(ConnectionString As String) As Boolean
            Try
                Using conn As New MySqlConnection(Prepare(ConnectionString))
                    conn.Open()
                    Return True
                End Using
            Catch
                Return False
            End Try
        End Function

        Public Shared Function ExecuteNonQuery(Sql As String, ConnectionString As String, ParamArray Parameters As SqlParameter()) As Integer
            Return Run(ConnectionString, Function(cmd) Command(cmd, Sql, Parameters).ExecuteNonQuery())
        End Function

        ''' <summary>The first value of the last result set, as T-SQL returns only the final SELECT.</summary>
        Public Shared Function ExecuteScalar(Sql As String, ConnectionString As String, ParamArray Parameters As SqlParameter()) As Object
            Return Run(ConnectionString,
                Function(cmd)
                    Dim result As Object = Nothing
                    Using reader = Command(cmd, Sql, Parameters).ExecuteReader()
                        Do
                            If reader.FieldCount > 0 Then result = If(reader.Read(), reader.GetValue(0), Nothing)
                        Loop While reader.NextResult()
                    End Using
                    Return result
                End Function)
        End Function

        Public Shared Function ExecuteDatatable(Sql As String, ConnectionString As String, ParamArray Parameters As SqlParameter()) As DataTable
            Return Run(ConnectionString,
                Function(cmd)
                    Dim dt As New DataTable()
                    Using adapter As New MySqlDataAdapter(Command(cmd, Sql, Parameters))
                        adapter.Fill(dt)
                    End Using
                    Return dt
                End Function)
        End Function

        Public Shared Function GetTableFromStoredProcedure(SpName As String, ConnectionString As String, Timeout As Integer) As DataTable
            Return ExecuteDatatable("CALL `" & SpName & "`()", ConnectionString)
        End Function

        Public Shared Function StoreProcedureExists(SpName As String) As Boolean
            Return Convert.ToInt32(ExecuteScalar("SELECT COUNT(*) FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE() AND ROUTINE_NAME = @name",
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, New SqlParameter("@name", SpName))) > 0
        End Function
    End Class
End Namespace

Namespace LORVAVEX.EVRERA.DataAccess
    Public Class SqlHelper
        Inherits LORVAVEX.PROCNASA.DataAccess.SqlHelper
    End Class
End Namespace
