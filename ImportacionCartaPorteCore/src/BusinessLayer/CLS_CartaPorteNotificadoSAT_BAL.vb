Namespace BusinessLayer
    ''' <summary>
    ''' Clase que maneja la capa lógica para la carta porte notificado AUDITANET
    ''' </summary>
    Public Class CLS_CartaPorteNotificadoSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteNotificado_BAL

        ''' <summary>
        ''' Points the inherited data access field at the SAT data layer once the base constructor
        ''' has finished.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_CartaPorteNotificado_DAL = New DataLayer.CLS_CartaPorteNotificadoSAT_DAL
        End Sub

    End Class
End Namespace
