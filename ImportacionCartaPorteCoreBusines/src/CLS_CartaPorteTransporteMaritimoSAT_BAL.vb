' Keeps the inherited transporte maritimo logic but, after MyBase.New, sets
' m_CartaPorteTransporteMaritimo_DAL to a new CLS_CartaPorteTransporteMaritimoSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteTransporteMaritimoSAT_BAL
    Inherits CLS_CartaPorteTransporteMaritimo_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteTransporteMaritimo_DAL = New CLS_CartaPorteTransporteMaritimoSAT_DAL()
    End Sub
End Class
