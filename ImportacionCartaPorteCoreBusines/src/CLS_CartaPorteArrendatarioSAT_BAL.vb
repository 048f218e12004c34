' Keeps the inherited arrendatario business logic but, after MyBase.New, sets
' m_CartaPorteArrendatario_DAL to CLS_CartaPorteArrendatarioSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteArrendatarioSAT_BAL
    Inherits CLS_CartaPorteArrendatario_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteArrendatario_DAL = New CLS_CartaPorteArrendatarioSAT_DAL()
    End Sub
End Class
