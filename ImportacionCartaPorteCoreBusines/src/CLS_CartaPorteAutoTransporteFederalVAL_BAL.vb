' On construction, overwrites the inherited m_CartaPorteAutoTransporteFederal_DAL with a
' CLS_CartaPorteAutoTransporteFederalVAL_DAL, redirecting base-class calls that go through that
' field.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports CartaPorteCore.DataLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteAutoTransporteFederalVAL_BAL
    Inherits CLS_CartaPorteAutoTransporteFederal_BAL

    Public Sub New()
        m_CartaPorteAutoTransporteFederal_DAL = New CLS_CartaPorteAutoTransporteFederalVAL_DAL()
    End Sub

End Class
