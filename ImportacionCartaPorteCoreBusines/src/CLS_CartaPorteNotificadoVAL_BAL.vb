' After the base constructor runs, sets m_CartaPorteNotificado_DAL to a new
' CLS_CartaPorteNotificadoVAL_DAL, redirecting inherited logic that uses that field.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports CartaPorteCore.DataLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteNotificadoVAL_BAL
    Inherits CLS_CartaPorteNotificado_BAL

    Public Sub New()
        m_CartaPorteNotificado_DAL = New CLS_CartaPorteNotificadoVAL_DAL
    End Sub

End Class
