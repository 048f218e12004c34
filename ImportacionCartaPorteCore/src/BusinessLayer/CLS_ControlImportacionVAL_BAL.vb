' Sets up the VAL import-control business object and installs the stored procedures it relies on.
' The constructor swaps in the VAL data layer. Each CreateSP method checks whether a named
' procedure exists and, if it does not, runs an embedded SQL resource after replacing its
' placeholder tokens with VAL-specific table and column names; two of them also fill in a header
' table name looked up through CLS_MAESTRA. Any error is rethrown with the method name as a
' prefix.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer
    Public Class CLS_ControlImportacionVAL_BAL
        Inherits CLS_ControlImportacion_BAL

        Public Sub New()
            MyBase.new
            m_ControlImportacion_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_ControlImportacionVAL_DAL
        End Sub

        ''' <summary>
        ''' The header table for eFact_ReceivedCFD is looked up first because the script needs it
        ''' for the &lt;TABLAMAESTRA&gt; token; this lookup runs even when the procedure already
        ''' exists.
        ''' </summary>
        Public Overloads Sub CreateSPValidAndInsert()
            Try
                Dim tablamaestra As String
                tablamaestra = New CLS_MAESTRA().GetHeaderTableName("eFact_ReceivedCFD")
                If Not SqlHelper.StoreProcedureExists("usp_ValidAndInsertControlImportacionVALIDANET") Then
                    ' <FILTRO> becomes an empty string, so the script gets no filter text. The
                    ' name checked above must equal the one the script creates once <SATELITE> is
                    ' replaced, or the check will not find it.
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_ValidAndInsertControlImportacion.Replace("<SATELITE>", "VALIDANET").Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONVAL").Replace("<UUID>", "UUID").Replace("<XML>", "CFDXML").Replace("<FILTRO>", "").Replace("<TABLAMAESTRA>", tablamaestra), Me.ConnectionString)
                End If
            Catch ex As Exception
                ' Only the message is carried into the new Exception, so callers see neither the
                ' original type nor its stack trace.
                Throw New Exception(String.Format("CreateSPValidAndInsert: {0}", ex.Message))
            End Try
        End Sub
        Public Overloads Sub CreateSPGetXML()
            Try
                Dim tablamaestra As String
                tablamaestra = New CLS_MAESTRA().GetHeaderTableName("eFact_ReceivedCFD")
                If Not SqlHelper.StoreProcedureExists("usp_GetXMLVALIDANET") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_GetXML.Replace("<SATELITE>", "VALIDANET").Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONVAL").Replace("<XML>", "CFDXML").Replace("<UUID>", "UUID").Replace("<TABLAMAESTRA>", tablamaestra), Me.ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateSPGetXML: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Unlike the two methods above, this script needs no header table; its tokens only tie it
        ''' to the VAL control-import and carta porte complement tables.
        ''' </summary>
        Public Overloads Sub CreateSPUpdateImportadoControlImportacion()
            Try
                If Not SqlHelper.StoreProcedureExists("SP_UpdateImportadoControlImportacionVALIDANET") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.SP_UpdateImportadoControlImportacion.Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONVAL").Replace("<COMPLEMENTOCARTAPORTE>", "COMPLEMENTOCARTAPORTEVAL").Replace("<SATELITE>", "VALIDANET"), Me.ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateSPUpdateImportadoControlImportacion: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' GetFolAct is checked without the VALIDANET suffix, and its resource is executed as is,
        ''' with no token substitution.
        ''' </summary>
        Public Overloads Sub CreateSPGetFolAct()
            Try
                If Not SqlHelper.StoreProcedureExists("GetFolAct") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_GetFolAct, Me.ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateSPGetFolAct: {0}", ex.Message))
            End Try
        End Sub
    End Class
End Namespace
