' Keeps the inherited pedimento business logic but, after MyBase.New, sets
' m_CartaPortePedimento_DAL to CLS_CartaPortePedimentoSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPortePedimentoSAT_BAL
    Inherits CLS_CartaPortePedimento_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPortePedimento_DAL = New CLS_CartaPortePedimentoSAT_DAL()
    End Sub
End Class
