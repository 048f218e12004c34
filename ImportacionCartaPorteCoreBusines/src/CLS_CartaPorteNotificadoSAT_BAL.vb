' Keeps the inherited notificado business logic but, after MyBase.New, sets
' m_CartaPorteNotificado_DAL to CLS_CartaPorteNotificadoSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteNotificadoSAT_BAL
    Inherits CLS_CartaPorteNotificado_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteNotificado_DAL = New CLS_CartaPorteNotificadoSAT_DAL()
    End Sub
End Class
