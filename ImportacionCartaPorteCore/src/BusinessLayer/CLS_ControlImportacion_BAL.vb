Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports ImportacionCartaPorteCore.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Import control of a module: its control book, and the procedure that registers the module's
    ''' invoices in it and marks those that carry a Carta Porte complement.
    ''' </summary>
    Public Class CLS_ControlImportacion_BAL
        Protected m_ControlImportacion_DAL As DataLayer.CLS_ControlImportacion_DAL

        Public Property ConnectionString As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString

        Public Sub New()
            m_ControlImportacion_DAL = New DataLayer.CLS_ControlImportacion_DAL
        End Sub

        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Return New CLS_BookStructure(m_ControlImportacion_DAL.BookName, AssemblyName) _
                .AddHeader(CLS_ControlImportacion_Info.FieldName.UUID, GetType(String)) _
                .AddHeader(CLS_ControlImportacion_Info.FieldName.ComprobanteId, GetType(Decimal)) _
                .AddHeader(CLS_ControlImportacion_Info.FieldName.EsCartaPorte, GetType(Boolean)) _
                .AddHeader(CLS_ControlImportacion_Info.FieldName.CPImportado, GetType(Boolean))
        End Function

        ''' <summary>
        ''' Runs the module's usp_ValidAndInsertControlImportacion (made by its CreateSPValidAndInsert),
        ''' chosen by Modulo, not by this instance's class; nothing runs while the procedure is missing.
        ''' </summary>
        Public Sub InsertAndValidateControlImportacion(Modulo As General.CLS_Enumeradores.eModuleName)
            Dim procedimiento As String = "usp_ValidAndInsertControlImportacion" & Modulo.ToString()
            If SqlHelper.StoreProcedureExists(procedimiento) Then
                SqlHelper.GetTableFromStoredProcedure(procedimiento, ConnectionString, 900)
            End If
        End Sub
    End Class
End Namespace
