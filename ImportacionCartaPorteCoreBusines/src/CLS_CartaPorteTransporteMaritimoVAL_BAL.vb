' Points the inherited m_CartaPorteTransporteMaritimo_DAL at a new
' CLS_CartaPorteTransporteMaritimoVAL_DAL, so base-class methods using that field reach it.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteTransporteMaritimoVAL_BAL
    Inherits CLS_CartaPorteTransporteMaritimo_BAL

    Public Sub New()

        m_CartaPorteTransporteMaritimo_DAL = New CLS_CartaPorteTransporteMaritimoVAL_DAL

    End Sub

End Class
