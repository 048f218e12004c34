' After the implicit base constructor, sets m_CartaPorteTransporteAereo_DAL to a new
' CLS_CartaPorteTransporteAereoVAL_DAL, so inherited logic using that field reaches it.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports CartaPorteCore.DataLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteTransporteAereoVAL_BAL
    Inherits CLS_CartaPorteTransporteAereo_BAL

    Public Sub New()
        m_CartaPorteTransporteAereo_DAL = New CLS_CartaPorteTransporteAereoVAL_DAL()
    End Sub

End Class
