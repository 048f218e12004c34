' When constructed, overwrites the inherited m_CartaPorteTransporteFerroviario_DAL with a fresh
' CLS_CartaPorteTransporteFerroviarioVAL_DAL, redirecting base-class calls that use that field.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports CartaPorteCore.DataLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteTransporteFerroviarioVAL_BAL
    Inherits CLS_CartaPorteTransporteFerroviario_BAL

    Public Sub New()

        m_CartaPorteTransporteFerroviario_DAL = New CLS_CartaPorteTransporteFerroviarioVAL_DAL

    End Sub

End Class
