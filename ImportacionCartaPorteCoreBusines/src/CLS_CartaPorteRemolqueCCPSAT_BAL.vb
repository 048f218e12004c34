' Keeps the inherited remolque business logic but, after MyBase.New, sets
' m_CartaPorteRemolqueCCP_DAL to CLS_CartaPorteRemolqueCCPSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteRemolqueCCPSAT_BAL
    Inherits CLS_CartaPorteRemolqueCCP_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteRemolqueCCP_DAL = New CLS_CartaPorteRemolqueCCPSAT_DAL()
    End Sub
End Class
