' Points the inherited data layer at CLS_ControlImportacionVAL_DAL and installs four stored
' procedures on the database at the inherited ConnectionString. Each Create method loads a SQL
' script from the project resources. If the existence check finds a procedure under the expected
' name, it turns CREATE PROCEDURE into ALTER PROCEDURE. It then fills angle-bracket placeholders
' with VALIDANET and VAL-suffixed names and executes the script. The methods share no fields
' beyond ConnectionString.
Imports ImportacionCartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools

Public Class CLS_ControlImportacionVAL_BAL
    Inherits CLS_ControlImportacion_BAL

    ''' <summary>
    ''' Runs after the base constructor, so this VAL DAL replaces whatever m_ControlImportacion_DAL
    ''' held.
    ''' </summary>
    Public Sub New()

        m_ControlImportacion_DAL = New CLS_ControlImportacionVAL_DAL()

    End Sub

    ''' <summary>
    ''' Deploys the usp_ValidAndInsertControlImportacion script, whose &lt;TABLAMAESTRA&gt;
    ''' placeholder needs the eFact_ReceivedCFD header table name looked up first.
    ''' </summary>
    Public Sub CreateSPValidAndInsert()

        Try

            Dim strTableMaster = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_ReceivedCFD")

            Dim strSQL As String = My.Resources.usp_ValidAndInsertControlImportacion

            If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_ValidAndInsertControlImportacionVALIDANET") Then
                ' Replace is case-sensitive, so the script must spell CREATE PROCEDURE exactly;
                ' switching to ALTER keeps a rerun from failing on an existing procedure.
                strSQL = strSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If

            ' For example, <CONTROLIMPORTACION> becomes CONTROLIMPORTACIONVAL and <XML> becomes
            ' CFDXML, while <FILTRO> is replaced with nothing.
            strSQL = strSQL.Replace("<SATELITE>", "VALIDANET").Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONVAL").Replace("<UUID>", "UUID").Replace("<XML>", "CFDXML").Replace("<FILTRO>", "").Replace("<TABLAMAESTRA>", strTableMaster)

            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL, ConnectionString)

        Catch ex As Exception
            ' Rethrows as a plain Exception carrying the method name and the original message.
            Throw New Exception(String.Format("CreateSPValidAndInsert: {0}", ex.Message))
        End Try

    End Sub

    Public Sub CreateSPGetXML()

        Try

            Dim strTableMaster = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_ReceivedCFD")

            Dim strSQL As String = My.Resources.usp_GetXML

            If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_GetXMLVALIDANET") Then
                strSQL = strSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If

            strSQL = strSQL.Replace("<SATELITE>", "VALIDANET").Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONVAL").Replace("<XML>", "CFDXML").Replace("<UUID>", "UUID").Replace("<TABLAMAESTRA>", strTableMaster)

            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL, ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPGetXML: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Needs no master table lookup; besides the satellite and control tokens it fills
    ''' &lt;COMPLEMENTOCARTAPORTE&gt; with COMPLEMENTOCARTAPORTEVAL.
    ''' </summary>
    Public Sub CreateSPUpdateImportadoControlImportacion()

        Try

            Dim strSQL As String = My.Resources.SP_UpdateImportadoControlImportacion

            If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("SP_UpdateImportadoControlImportacionVALIDANET") Then
                strSQL = strSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If

            strSQL = strSQL.Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONVAL").Replace("<COMPLEMENTOCARTAPORTE>", "COMPLEMENTOCARTAPORTEVAL").Replace("<SATELITE>", "VALIDANET")

            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL, ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPUpdateImportadoControlImportacion: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Runs usp_GetFolAct with no placeholder substitution and checks for an existing procedure
    ''' under the plain name GetFolAct.
    ''' </summary>
    Public Sub CreateSPGetFolAct()

        Try

            Dim strSQL As String = My.Resources.usp_GetFolAct

            If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("GetFolAct") Then
                strSQL = strSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If

            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL, ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPGetFolAct: {0}", ex.Message))
        End Try

    End Sub


End Class
