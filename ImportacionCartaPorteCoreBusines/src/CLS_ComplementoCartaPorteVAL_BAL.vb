' Sets the inherited m_ComplementoCartaPorte_DAL to a new CLS_ComplementoCartaPorteVAL_DAL, so
' base-class methods using that field reach it.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools

Public Class CLS_ComplementoCartaPorteVAL_BAL
    Inherits CLS_ComplementoCartaPorte_BAL

    Public Sub New()

        m_ComplementoCartaPorte_DAL = New CLS_ComplementoCartaPorteVAL_DAL()

    End Sub

End Class
