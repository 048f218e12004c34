' Swaps the inherited m_CartaPorteArrendatario_DAL for a new CLS_CartaPorteArrendatarioVAL_DAL, so
' base-class logic using that field reaches it.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteArrendatarioVAL_BAL
    Inherits CLS_CartaPorteArrendatario_BAL

    Public Sub New()

        m_CartaPorteArrendatario_DAL = New CLS_CartaPorteArrendatarioVAL_DAL()

    End Sub

End Class
