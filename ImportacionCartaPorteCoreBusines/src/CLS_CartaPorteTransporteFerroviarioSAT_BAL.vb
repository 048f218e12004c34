' Reuses CLS_CartaPorteTransporteFerroviario_BAL unchanged, except that once MyBase.New returns,
' m_CartaPorteTransporteFerroviario_DAL holds a new CLS_CartaPorteTransporteFerroviarioSAT_DAL
' instance.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteTransporteFerroviarioSAT_BAL
    Inherits CLS_CartaPorteTransporteFerroviario_BAL
    Sub New()
        MyBase.New()
        m_CartaPorteTransporteFerroviario_DAL = New CLS_CartaPorteTransporteFerroviarioSAT_DAL()
    End Sub
End Class
