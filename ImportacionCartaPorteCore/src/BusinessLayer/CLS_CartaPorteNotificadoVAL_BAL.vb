' Inherits the notificado business class and, after MyBase.new, overwrites its data-access field
' with the VAL data layer.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteNotificadoVAL_BAL
        Inherits CLS_CartaPorteNotificado_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteNotificado_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteNotificadoVAL_DAL
        End Sub
    End Class
End Namespace
