' Points the inherited m_CartaPorteGuiaIdentificacion_DAL at a fresh
' CLS_CartaPorteGuiaIdentificacionVAL_DAL, so base-class methods using it reach the VAL data
' layer.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteGuiaIdentificacionVAL_BAL
    Inherits CLS_CartaPorteGuiaIdentificacion_BAL

    Public Sub New()

        m_CartaPorteGuiaIdentificacion_DAL = New CLS_CartaPorteGuiaIdentificacionVAL_DAL

    End Sub

End Class
