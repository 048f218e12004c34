' Reuses CLS_CartaPorteAutoTransporteFederal_BAL unchanged, except that once MyBase.New returns,
' m_CartaPorteAutoTransporteFederal_DAL holds a new CLS_CartaPorteAutoTransporteFederalSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteAutoTransporteFederalSAT_BAL
    Inherits CLS_CartaPorteAutoTransporteFederal_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteAutoTransporteFederal_DAL = New CLS_CartaPorteAutoTransporteFederalSAT_DAL()
    End Sub
End Class
