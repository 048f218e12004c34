' Overwrites the inherited m_CartaPorteRegimenAduaneroCCP_DAL with a
' CLS_CartaPorteRegimenAduaneroCCPVAL_DAL, so base-class calls through that field reach the VAL
' data layer.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteRegimenAduaneroCCPVAL_BAL
    Inherits CLS_CartaPorteRegimenAduaneroCCP_BAL

    Public Sub New()

        m_CartaPorteRegimenAduaneroCCP_DAL = New CLS_CartaPorteRegimenAduaneroCCPVAL_DAL()

    End Sub

End Class
