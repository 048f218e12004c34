' On construction, replaces m_CartaPorteRemolqueCCP_DAL with a CLS_CartaPorteRemolqueCCPVAL_DAL,
' so inherited methods using that field go through it.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteRemolqueCCPVAL_BAL
    Inherits CLS_CartaPorteRemolqueCCP_BAL

    Public Sub New()

        m_CartaPorteRemolqueCCP_DAL = New CLS_CartaPorteRemolqueCCPVAL_DAL()

    End Sub

End Class
