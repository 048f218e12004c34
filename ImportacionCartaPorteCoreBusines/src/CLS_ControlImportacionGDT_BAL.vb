' Installs the GUARDATA versions of several stored procedures by loading SQL templates from the
' project resources, filling in their placeholders and running them against ConnectionString. The
' constructor puts CLS_ControlImportacionGDT_DAL in the base class's data-access field, so
' inherited operations use it. When a procedure already exists, each Create method turns CREATE
' into ALTER, so repeated calls update it instead of failing. The methods share no state beyond
' the inherited connection string and can run in any order.
Imports LORVAVEX
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_ControlImportacionGDT_BAL
    Inherits CLS_ControlImportacion_BAL


    Public Sub New()
        ' Base members that use m_ControlImportacion_DAL get the GDT implementation.
        MyBase.m_ControlImportacion_DAL = New CLS_ControlImportacionGDT_DAL

    End Sub

    Public Sub CreateSPValidAndInsert()
        Try
            Dim LtablaMaestra = New CLS_MAESTRA().GetHeaderTableName("GMAESTRA")
            Dim Lquery As String = My.Resources.usp_ValidAndInsertControlImportacion
            ' The check uses the GUARDATA-suffixed name, which must match the name the script
            ' produces after substitution; otherwise CREATE runs against an existing procedure and
            ' the database rejects it.
            If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_ValidAndInsertControlImportacionGUARDATA") Then
                Lquery = Lquery.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            ' <FILTRO> receives a condition on TIPOCOMPROBANTE naming INGRESO and TRASLADO, and
            ' <TABLAMAESTRA> gets the table name looked up for GMAESTRA.
            Lquery = Lquery.Replace("<SATELITE>", "GUARDATA").Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONGDT").Replace("<UUID>", "UUID").Replace("<XML>", "XML").Replace("<FILTRO>", "AND TIPOCOMPROBANTE='INGRESO' OR TIPOCOMPROBANTE='TRASLADO'").Replace("<TABLAMAESTRA>", LtablaMaestra)
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(Lquery, ConnectionString)
        Catch ex As Exception
            ' Only the message survives, prefixed with the method name, and the original exception
            ' is not attached as InnerException.
            Throw New Exception(String.Format("CreateSPValidAndInsert: {0}", ex.Message))
        End Try
    End Sub

    Public Sub CreateSPGetXML()
        Try
            Dim LtablaMaestra = New CLS_MAESTRA().GetHeaderTableName("GMAESTRA")
            Dim Lquery As String = My.Resources.usp_GetXML
            If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("usp_GetXMLGUARDATA") Then
                Lquery = Lquery.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            Lquery = Lquery.Replace("<SATELITE>", "GUARDATA").Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONGDT").Replace("<XML>", "XML").Replace("<UUID>", "UUID").Replace("<TABLAMAESTRA>", LtablaMaestra)
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(Lquery, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPGetXML: {0}", ex.Message))
        End Try
    End Sub

    Public Sub CreateSPUpdateImportadoControlImportacion()
        Try
            Dim Lquery As String = My.Resources.SP_UpdateImportadoControlImportacion
            If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("SP_UpdateImportadoControlImportacionGUARDATA") Then
                Lquery = Lquery.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            ' This script needs no master table name, but it maps <COMPLEMENTOCARTAPORTE> to the
            ' GDT table.
            Lquery = Lquery.Replace("<CONTROLIMPORTACION>", "CONTROLIMPORTACIONGDT").Replace("<COMPLEMENTOCARTAPORTE>", "COMPLEMENTOCARTAPORTEGDT").Replace("<SATELITE>", "GUARDATA")
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(Lquery, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPUpdateImportadoControlImportacion: {0}", ex.Message))
        End Try
    End Sub

    Public Sub CreateSPGetFolAct()
        Try
            Dim Lquery As String = My.Resources.usp_GetFolAct
            ' The existence check uses the unsuffixed name, and the script runs with no
            ' placeholder substitution.
            If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("GetFolAct") Then
                Lquery = Lquery.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(Lquery, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPGetFolAct: {0}", ex.Message))
        End Try
    End Sub


End Class
