' Keeps the inherited regimen aduanero logic but, after MyBase.New, sets
' m_CartaPorteRegimenAduaneroCCP_DAL to a new CLS_CartaPorteRegimenAduaneroCCPSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteRegimenAduaneroCCPSAT_BAL
    Inherits CLS_CartaPorteRegimenAduaneroCCP_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteRegimenAduaneroCCP_DAL = New CLS_CartaPorteRegimenAduaneroCCPSAT_DAL()
    End Sub
End Class
