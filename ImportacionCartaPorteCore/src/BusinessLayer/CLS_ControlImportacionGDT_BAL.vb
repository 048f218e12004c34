' Binds the inherited import-control logic to the GDT data layer and adds setup routines that
' install stored procedures. Each routine checks whether a procedure with the expected name exists
' and, only if it does not, executes a SQL script from the project resources against
' ConnectionString. Before running, placeholder tokens in the script are replaced with
' GUARDATA-specific table and column names. Any failure is rethrown as a new Exception whose
' message starts with the method name.
Imports LORVAVEX

Namespace BusinessLayer

    Public Class CLS_ControlImportacionGDT_BAL
        Inherits CLS_ControlImportacion_BAL

#Region "CONSTRUCTOR"

        Public Sub New()

            m_ControlImportacion_DAL = New DataLayer.CLS_ControlImportacionGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

#Region "METODOS PUBLICOS"

        Public Sub CreateSPValidAndInsert()

            Try

                Dim maestra As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' Fills the <TABLAMAESTRA> token from GetHeaderTableName at run time rather than
                ' from a fixed table name.
                Dim tablaMaestra As String = maestra.GetHeaderTableName("GMAESTRA")

                If Not PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_ValidAndInsertControlImportacionGUARDATA") Then

                    ' Each Replace fills every occurrence of one placeholder; the <FILTRO> value
                    ' is inserted verbatim as SQL text.
                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.usp_ValidAndInsertControlImportacion.Replace("<SATELITE>", "GUARDATA").Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONGDT").Replace("<UUID>", "UUID").Replace("<XML>", "XML").Replace("<FILTRO>", "AND TIPOCOMPROBANTE='INGRESO' OR TIPOCOMPROBANTE='TRASLADO'").Replace("<TABLAMAESTRA>", tablaMaestra), ConnectionString)


                End If

            Catch ex As Exception

                ' Covers failures in the name lookup, the existence check and the script execution
                ' alike.
                Throw New Exception($"CreateSPValidAndInsert: {ex.Message}")

            End Try

        End Sub

        Public Sub CreateSPGetXML()

            Try

                Dim maestra As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Dim tablaMaestra As String = maestra.GetHeaderTableName("GMAESTRA")

                If Not PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_GetXMLGUARDATA") Then

                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.usp_GetXML.Replace("<SATELITE>", "GUARDATA").Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONGDT").Replace("<XML>", "XML").Replace("<UUID>", "UUID").Replace("<TABLAMAESTRA>", tablaMaestra), ConnectionString)


                End If

            Catch ex As Exception

                Throw New Exception($"CreateSPGetXML: {ex.Message}")

            End Try

        End Sub
        
        Public Sub CreateSPUpdateImportadoControlImportacion()

            Try

                ' This template needs no master table name, only the GDT control and complement
                ' table names.
                If Not PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("SP_UpdateImportadoControlImportacionGUARDATA") Then

                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.SP_UpdateImportadoControlImportacion.Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONGDT").Replace("<COMPLEMENTOCARTAPORTE>", "COMPLEMENTOCARTAPORTEGDT").Replace("<SATELITE>", "GUARDATA"), ConnectionString)


                End If

            Catch ex As Exception

                Throw New Exception($"CreateSPUpdateImportadoControlImportacion: {ex.Message}")

            End Try

        End Sub

        Public Sub CreateSPGetFolAct()

            Try

                ' The name has no GUARDATA suffix and the resource script runs with no token
                ' replacement.
                If Not PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("GetFolAct") Then

                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.usp_GetFolAct, ConnectionString)

                End If

            Catch ex As Exception

                Throw New Exception($"CreateSPGetFolAct: {ex.Message}")

            End Try

        End Sub

#End Region 'METODOS PUBLICOS

    End Class

End Namespace
