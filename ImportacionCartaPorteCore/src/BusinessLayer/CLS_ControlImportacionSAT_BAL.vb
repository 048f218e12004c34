' Extends the import-control business logic with an SAT data-access object and with setup methods
' that create stored procedures on demand. Each Create method checks whether its procedure exists.
' If it does not, the method runs a SQL script from the project resources against
' ConnectionString, filling placeholders such as <SATELITE> and <UUID> with SAT table and column
' names. Because existing procedures are skipped, calling a method again does nothing once its
' procedure is present. Failures are rethrown as a plain Exception whose message is prefixed with
' the method name and that carries only the original message.
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer
    Public Class CLS_ControlImportacionSAT_BAL
        Inherits CLS_ControlImportacion_BAL

        Public Sub New()
            MyBase.New()
            ' Assigned after the base constructor so inherited methods work through the SAT
            ' data-access class.
            m_ControlImportacion_DAL = New DataLayer.CLS_ControlImportacionSAT_DAL
        End Sub


        Public Sub CreateSPValidAndInsert()
            Try
                ' The check uses the final procedure name, so an already-created procedure is left
                ' untouched and its script is not rerun.
                If Not SqlHelper.StoreProcedureExists("usp_ValidAndInsertControlImportacionAUDITANET") Then

                    ' Placeholders are swapped by plain string replacement, so every occurrence of
                    ' each tag changes; <FILTRO> receives a raw SQL predicate fragment rather than
                    ' a name.
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_ValidAndInsertControlImportacion _
                                          .Replace("<SATELITE>", "AUDITANET") _
                                          .Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONSAT") _
                                          .Replace("<UUID>", "UUIDSAT") _
                                          .Replace("<XML>", "XMLSAT") _
                                          .Replace("<FILTRO>", "AND TIPOCOMPROBANTESAT='INGRESO' OR TIPOCOMPROBANTESAT='TRASLADO'") _
                                          .Replace("<TABLAMAESTRA>", "GMAESTRASAT"), ConnectionString)

                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateSPValidAndInsert: {0}", ex.Message))
            End Try
        End Sub

        Public Sub CreateSPGetXML()
            Try
                If Not SqlHelper.StoreProcedureExists("usp_GetXMLAUDITANET") Then

                    ' Same template approach as above, without the <FILTRO> tag.
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_GetXML _
                                          .Replace("<SATELITE>", "AUDITANET") _
                                          .Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONSAT") _
                                          .Replace("<XML>", "XMLSAT") _
                                          .Replace("<UUID>", "UUIDSAT") _
                                          .Replace("<TABLAMAESTRA>", "GMAESTRASAT"), ConnectionString)

                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateSPGetXML: {0}", ex.Message))
            End Try
        End Sub

        Public Sub CreateSPUpdateImportadoControlImportacion()
            Try
                If Not SqlHelper.StoreProcedureExists("SP_UpdateImportadoControlImportacionAUDITANET") Then

                    ' This template also takes the SAT complement table name.
                    SqlHelper.ExecuteNonQuery(My.Resources.SP_UpdateImportadoControlImportacion _
                                          .Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONSAT") _
                                          .Replace("<COMPLEMENTOCARTAPORTE>", "COMPLEMENTOCARTAPORTESAT") _
                                          .Replace("<SATELITE>", "AUDITANET"), ConnectionString)

                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateSPUpdateImportadoControlImportacion: {0}", ex.Message))
            End Try
        End Sub

        Public Sub CreateSPGetFolAct()
            Try
                ' This procedure name has no AUDITANET suffix, and its script runs with no
                ' placeholder replacement.
                If Not SqlHelper.StoreProcedureExists("GetFolAct") Then

                    SqlHelper.ExecuteNonQuery(My.Resources.usp_GetFolAct, ConnectionString)

                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CreateSPGetFolAct: {0}", ex.Message))
            End Try
        End Sub

    End Class
End Namespace
