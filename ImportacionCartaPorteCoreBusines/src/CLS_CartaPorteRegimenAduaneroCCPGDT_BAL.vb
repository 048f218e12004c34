' Keeps the inherited regimen aduanero logic but, after MyBase.New, sets
' m_CartaPorteRegimenAduaneroCCP_DAL to a new CLS_CartaPorteRegimenAduaneroCCPGDT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteRegimenAduaneroCCPGDT_BAL
    Inherits CLS_CartaPorteRegimenAduaneroCCP_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteRegimenAduaneroCCP_DAL = New CLS_CartaPorteRegimenAduaneroCCPGDT_DAL()
    End Sub
End Class
