Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteTransporteFerroviarioCarroSAT_BAL
    Inherits CLS_CartaPorteTransporteFerroviarioCarro_BAL
    Sub New()
        MyBase.New()
        ' Set after the base constructor has run, so this SAT data-access class is kept.
        m_CartaPorteTransporteFerroviarioCarro_DAL = New CLS_CartaPorteTransporteFerroviarioCarroSAT_DAL()
    End Sub
End Class
