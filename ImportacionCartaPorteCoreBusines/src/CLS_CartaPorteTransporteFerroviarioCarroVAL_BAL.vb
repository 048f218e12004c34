' Replaces the inherited m_CartaPorteTransporteFerroviarioCarro_DAL with a
' CLS_CartaPorteTransporteFerroviarioCarroVAL_DAL, so base-class methods using that field go
' through it.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteTransporteFerroviarioCarroVAL_BAL
    Inherits CLS_CartaPorteTransporteFerroviarioCarro_BAL

    Public Sub New()

        m_CartaPorteTransporteFerroviarioCarro_DAL = New CLS_CartaPorteTransporteFerroviarioCarroVAL_DAL

    End Sub

End Class
