' Forwards comprobante lookups by UUID and module to a new CLS_Comprobante_DAL per call, copying
' ConnectionString into it. ConnectionString must therefore be set before either method is called.
Imports ImportacionCartaPorteCore.General
Namespace BusinessLayer
Public Class CLS_Comprobante_BAL

    Protected m_Comprobante_DAL As DataLayer.CLS_Comprobante_DAL

    Public Property ConnectionString As String

    Public Function GetComprobante(ByVal UUID As String, Modulo As CLS_Enumeradores.eModuleName) As EntityObjects.CLS_Comprobante_Info

        Dim ComprobanteDAL As New DataLayer.CLS_Comprobante_DAL With {.ConnectionString = ConnectionString}
        Return ComprobanteDAL.GetComprobante(UUID, Modulo)

    End Function

    ''' <summary>
    ''' Returns the comprobante's XML as the data layer supplies it.
    ''' </summary>
    Public Function GetXMLComprobante(ByVal UUID As String, Modulo As CLS_Enumeradores.eModuleName) As String

        Dim ComprobanteDAL As New DataLayer.CLS_Comprobante_DAL With {.ConnectionString = ConnectionString}
        Return ComprobanteDAL.GetXMLComprobante(UUID, Modulo)

    End Function


End Class
End Namespace
