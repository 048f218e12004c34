' Extends the import-control business logic with the SAT data layer and with methods that install
' stored procedures in the database behind ConnectionString. Each installer loads a SQL script
' from My.Resources, switches CREATE PROCEDURE to ALTER PROCEDURE when SqlHelper reports the
' procedure already exists, fills the script's angle-bracket placeholders with SAT table and
' column names, and runs it with SqlHelper.ExecuteNonQuery. The installers share no state beyond
' ConnectionString, and none of them calls another.
Imports ImportacionCartaPorteCore.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Public Class CLS_ControlImportacionSAT_BAL
    Inherits CLS_ControlImportacion_BAL
    Public Sub New()
        MyBase.New()
        m_ControlImportacion_DAL = New CLS_ControlImportacionSAT_DAL()
    End Sub

    ''' <summary>
    ''' Installs the valid-and-insert procedure; a failure at any step surfaces as one Exception
    ''' whose message is prefixed with this method's name.
    ''' </summary>
    Public Sub CreateSPValidAndInsert()
        Try
            Dim script As String = My.Resources.usp_ValidAndInsertControlImportacion
            ' Running CREATE against an existing procedure would fail, so the swap lets this
            ' method be called repeatedly; String.Replace is case-sensitive, so only the exact
            ' text "CREATE PROCEDURE" is rewritten.
            If SqlHelper.StoreProcedureExists("usp_ValidAndInsertControlImportacionAUDITANET") Then
                script = script.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            ' Each placeholder is replaced everywhere it appears; <FILTRO> becomes a literal SQL
            ' fragment spliced into the script text, not a parameter.
            script = script.Replace("<SATELITE>", "AUDITANET") _
                    .Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONSAT") _
                    .Replace("<UUID>", "UUIDSAT") _
                    .Replace("<XML>", "XMLSAT") _
                    .Replace("<FILTRO>", "AND TIPOCOMPROBANTESAT='INGRESO' OR TIPOCOMPROBANTESAT='TRASLADO'") _
                    .Replace("<TABLAMAESTRA>", "GMAESTRASAT")
            SqlHelper.ExecuteNonQuery(script, ConnectionString)
        Catch ex As Exception
            ' The new Exception keeps only the original message, so callers see text such as
            ' "CreateSPValidAndInsert: <original message>".
            Throw New Exception(String.Format("CreateSPValidAndInsert: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as CreateSPValidAndInsert, but with the usp_GetXML script and no &lt;FILTRO&gt;
    ''' substitution.
    ''' </summary>
    Public Sub CreateSPGetXML()
        Try
            Dim Script As String = My.Resources.usp_GetXML
            If SqlHelper.StoreProcedureExists("usp_GetXMLAUDITANET") Then
                Script = Script.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            Script = Script.Replace("<SATELITE>", "AUDITANET") _
                    .Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONSAT") _
                    .Replace("<XML>", "XMLSAT") _
                    .Replace("<UUID>", "UUIDSAT") _
                    .Replace("<TABLAMAESTRA>", "GMAESTRASAT")
            SqlHelper.ExecuteNonQuery(Script, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPGetXML: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Installs the update-imported procedure, mapping &lt;COMPLEMENTOCARTAPORTE&gt; to
    ''' COMPLEMENTOCARTAPORTESAT in addition to the control table and satellite names.
    ''' </summary>
    Public Sub CreateSPUpdateImportadoControlImportacion()
        Try
            Dim Script As String = My.Resources.SP_UpdateImportadoControlImportacion
            If SqlHelper.StoreProcedureExists("SP_UpdateImportadoControlImportacionAUDITANET") Then
                Script = Script.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            Script = Script.Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONSAT") _
                           .Replace("<COMPLEMENTOCARTAPORTE>", "COMPLEMENTOCARTAPORTESAT") _
                           .Replace("<SATELITE>", "AUDITANET")
            SqlHelper.ExecuteNonQuery(Script, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPUpdateImportadoControlImportacion: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other installers, this one runs usp_GetFolAct as stored, with no placeholder
    ''' substitution, and checks for a procedure named GetFolAct.
    ''' </summary>
    Public Sub CreateSPGetFolAct()
        Try
            Dim Script As String = My.Resources.usp_GetFolAct
            If SqlHelper.StoreProcedureExists("GetFolAct") Then
                Script = Script.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            SqlHelper.ExecuteNonQuery(Script, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPGetFolAct: {0}", ex.Message))
        End Try
    End Sub
End Class
