' Stand-in for the LORVAVEX framework's report definitions (table dbCONF_REPORTES with its
' questions dbCONF_REPORTES_PREGUNTAS), the report helps (dbAyudas) and the file attachments
' (dbFileAttach) that hold a report's .rpt file.
Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX
    Friend Module SqlParameters
        ''' <summary>A parameter whose value is bound as Object (never taken for an SqlDbType).</summary>
        Friend Function SqlArg(Name As String, Value As Object) As SqlParameter
            Return New SqlParameter(Name, Value)
        End Function
    End Module
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

    Public Class CLS_ReportInfo
        Public Enum eReportType
            CRYSTAL_REPORT = 1
            Report = 2
            GENERIC = 3
        End Enum

        Public Property Id As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property ReportType As eReportType
        Public Property SQLStatement As String
        ''' <summary>Whether the verification may rewrite the report; a new report may.</summary>
        Public Property ActualizarPorChk As Boolean = True
    End Class

    Public Class CLS_ReportQuestionInfo
        Public Property FilterName As String
        Public Property FilterPrompt As String
        Public Property FieldType As String
        Public Property CompareOperator As String
        Public Property DefaultValue As String
        Public Property HelpId As Integer
    End Class

    Public Class CLS_FileAttachInfo
        Public Property Id As Integer
        Public Property ProgramSec As String
        Public Property IdSec As Integer
        Public Property AttachDate As Date
        Public Property FileName As String
        Public Property FileData As Byte()
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_ReportBAL
        Protected ReadOnly Property ConnectionString As String
            Get
                Return LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        ''' <summary>The report of that name, or Nothing when there is none.</summary>
        Public Function GetReport(Name As String) As CLS_ReportInfo
            Dim dt = SqlHelper.ExecuteDatatable("SELECT * FROM dbCONF_REPORTES WHERE Name = @name", ConnectionString, SqlArg("@name", Name))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New CLS_ReportInfo With {.Id = r("Id"), .Name = r("Name").ToString(), .Description = r("Description").ToString(),
                .ReportType = r("ReportType"), .SQLStatement = r("SQLStatement").ToString(), .ActualizarPorChk = r("ActualizarPorChk")}
        End Function

        ''' <summary>Inserts or updates the report and replaces its questions; returns its id.</summary>
        Public Function Save(Info As CLS_ReportInfo, Questions As List(Of CLS_ReportQuestionInfo)) As Integer
            Dim values = {SqlArg("@id", Info.Id), SqlArg("@name", Info.Name), SqlArg("@description", If(Info.Description, "")), SqlArg("@type", CInt(Info.ReportType)),
                SqlArg("@sql", Info.SQLStatement), SqlArg("@chk", Info.ActualizarPorChk)}
            If Info.Id > 0 Then
                SqlHelper.ExecuteNonQuery("UPDATE dbCONF_REPORTES SET Name = @name, Description = @description, ReportType = @type, SQLStatement = @sql, ActualizarPorChk = @chk WHERE Id = @id", ConnectionString, values)
            Else
                Info.Id = Convert.ToInt32(SqlHelper.ExecuteScalar("INSERT INTO dbCONF_REPORTES (Name, Description, ReportType, SQLStatement, ActualizarPorChk) VALUES (@name, @description, @type, @sql, @chk); SELECT LAST_INSERT_ID();", ConnectionString, values))
            End If
            SqlHelper.ExecuteNonQuery("DELETE FROM dbCONF_REPORTES_PREGUNTAS WHERE ReportId = @id", ConnectionString, SqlArg("@id", Info.Id))
            If Questions IsNot Nothing Then
                For i = 0 To Questions.Count - 1
                    Dim q = Questions(i)
                    SqlHelper.ExecuteNonQuery("INSERT INTO dbCONF_REPORTES_PREGUNTAS (ReportId, Position, FilterName, FilterPrompt, FieldType, CompareOperator, DefaultValue, HelpId) VALUES (@id, @pos, @name, @prompt, @type, @op, @default, @help)",
                        ConnectionString, SqlArg("@id", Info.Id), SqlArg("@pos", i), SqlArg("@name", q.FilterName), SqlArg("@prompt", If(q.FilterPrompt, "")), SqlArg("@type", If(q.FieldType, "")),
                        SqlArg("@op", If(q.CompareOperator, "=")), SqlArg("@default", q.DefaultValue), SqlArg("@help", q.HelpId))
                Next
            End If
            Return Info.Id
        End Function

        ''' <summary>Writes the report's attached .rpt file into Folder and returns its path; Nothing when none is attached.</summary>
        Public Function GetRPTFilePath(Folder As String, ReportId As Integer) As String
            Dim dt = SqlHelper.ExecuteDatatable("SELECT FileName, FileData FROM dbFileAttach WHERE ProgramSec = 'dbCONF_REPORTES' AND IdSec = @id ORDER BY Id DESC LIMIT 1",
                ConnectionString, SqlArg("@id", ReportId))
            If dt.Rows.Count = 0 Then Return Nothing
            Directory.CreateDirectory(Folder)
            Dim filePath = Path.Combine(Folder, dt.Rows(0)("FileName").ToString())
            File.WriteAllBytes(filePath, CType(dt.Rows(0)("FileData"), Byte()))
            Return filePath
        End Function
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    ''' <summary>The same report access, reachable from code that does not import InternalBooks.</summary>
    Public Class CLS_ReportBAL
        Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ReportBAL
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>Files attached to a framework row (ProgramSec = table, IdSec = row id).</summary>
    Public Class CLS_FileAttach
        ''' <summary>Stores the file, replacing an attachment of the same name on the same row; returns its id.</summary>
        Public Function Save(Info As CLS_FileAttachInfo) As Integer
            Dim cs = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim values = {SqlArg("@sec", Info.ProgramSec), SqlArg("@idsec", Info.IdSec),
                SqlArg("@date", Info.AttachDate), SqlArg("@name", Info.FileName), SqlArg("@data", Info.FileData)}
            SqlHelper.ExecuteNonQuery("DELETE FROM dbFileAttach WHERE ProgramSec = @sec AND IdSec = @idsec AND FileName = @name", cs, values)
            Info.Id = Convert.ToInt32(SqlHelper.ExecuteScalar("INSERT INTO dbFileAttach (ProgramSec, IdSec, AttachDate, FileName, FileData) VALUES (@sec, @idsec, @date, @name, @data); SELECT LAST_INSERT_ID();", cs, values))
            Return Info.Id
        End Function
    End Class

    ''' <summary>Help lists offered for report questions (dbAyudas).</summary>
    Public Class CLS_AniosBAL
        Public Shared Function GetHelp_Anios() As Integer
            Return GetHelp("Anios")
        End Function

        Friend Shared Function GetHelp(Name As String) As Integer
            Return Convert.ToInt32(SqlHelper.ExecuteScalar("SELECT Id FROM dbAyudas WHERE Name = @name", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                SqlArg("@name", Name)))
        End Function
    End Class

    Public Class CLS_MesesBAL
        Public Shared Function GetHelp_Meses() As Integer
            Return CLS_AniosBAL.GetHelp("Meses")
        End Function
    End Class

End Namespace
