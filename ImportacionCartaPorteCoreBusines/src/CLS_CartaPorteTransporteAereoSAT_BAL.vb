' Keeps the inherited transporte aereo logic but, after MyBase.New, sets
' m_CartaPorteTransporteAereo_DAL to a new CLS_CartaPorteTransporteAereoSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteTransporteAereoSAT_BAL
    Inherits CLS_CartaPorteTransporteAereo_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteTransporteAereo_DAL = New CLS_CartaPorteTransporteAereoSAT_DAL()
    End Sub
End Class
