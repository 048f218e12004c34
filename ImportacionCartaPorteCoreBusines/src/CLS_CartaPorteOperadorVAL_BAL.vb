' Overwrites the inherited m_CartaPorteOperador_DAL with a CLS_CartaPorteOperadorVAL_DAL, so
' base-class calls through that field reach it.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteOperadorVAL_BAL
    Inherits CLS_CartaPorteOperador_BAL

    Public Sub New()
        m_CartaPorteOperador_DAL = New CLS_CartaPorteOperadorVAL_DAL
    End Sub

End Class
