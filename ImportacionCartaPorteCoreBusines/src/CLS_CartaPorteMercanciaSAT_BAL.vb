' Keeps the inherited mercancia business logic but, after MyBase.New, sets
' m_CartaPorteMercancia_DAL to CLS_CartaPorteMercanciaSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteMercanciaSAT_BAL
    Inherits CLS_CartaPorteMercancia_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteMercancia_DAL = New CLS_CartaPorteMercanciaSAT_DAL()
    End Sub
End Class
