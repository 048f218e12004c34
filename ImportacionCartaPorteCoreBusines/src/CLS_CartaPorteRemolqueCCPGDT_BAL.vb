' Keeps the inherited remolque business logic but, after MyBase.New, sets
' m_CartaPorteRemolqueCCP_DAL to CLS_CartaPorteRemolqueCCPGDT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteRemolqueCCPGDT_BAL
    Inherits CLS_CartaPorteRemolqueCCP_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteRemolqueCCP_DAL = New CLS_CartaPorteRemolqueCCPGDT_DAL()
    End Sub
End Class
