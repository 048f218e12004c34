Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports ImportacionCartaPorteCore.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Paging of the import: one row per module (Satelite) with the page it is on (Pagina) and how
    ''' many invoices a page holds (Registros).
    ''' </summary>
    Public Class CLS_ControlPaginado_BAL
        Private Const DefaultRegistros As Integer = 500
        Protected m_ControlPaginado_DAL As DataLayer.CLS_ControlPaginado_DAL

        Public Sub New()
            m_ControlPaginado_DAL = New DataLayer.CLS_ControlPaginado_DAL
        End Sub

        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Return New CLS_BookStructure(m_ControlPaginado_DAL.BookName, AssemblyName) _
                .AddHeader(CLS_ControlPaginado_Info.FieldNames.Pagina, GetType(Double)) _
                .AddHeader(CLS_ControlPaginado_Info.FieldNames.Registros, GetType(Double)) _
                .AddHeader(CLS_ControlPaginado_Info.FieldNames.Satelite, GetType(String))
        End Function

        ''' <summary>
        ''' Gives each module that has no paging row yet the default one: page 1 of DefaultRegistros
        ''' invoices. Rows already there are kept as they are.
        ''' </summary>
        Public Sub VerifyDefaultPaginado()
            Dim paginado As New CLS_BookDataset(m_ControlPaginado_DAL.BookName, "")
            For Each Modulo As General.CLS_Enumeradores.eModuleName In [Enum].GetValues(GetType(General.CLS_Enumeradores.eModuleName))
                If Modulo = General.CLS_Enumeradores.eModuleName.NINGUNO OrElse
                    paginado.HeaderTable.Select(String.Format("{0} = '{1}'", CLS_ControlPaginado_Info.FieldNames.Satelite, Modulo)).Length > 0 Then Continue For
                Dim dr As DataRow = paginado.HeaderTable.NewRow()
                dr(CLS_ControlPaginado_Info.FieldNames.Satelite) = Modulo.ToString()
                dr(CLS_ControlPaginado_Info.FieldNames.Pagina) = 1
                dr(CLS_ControlPaginado_Info.FieldNames.Registros) = DefaultRegistros
                paginado.HeaderTable.Rows.Add(dr)
            Next
            paginado.Update()
        End Sub
    End Class
End Namespace
