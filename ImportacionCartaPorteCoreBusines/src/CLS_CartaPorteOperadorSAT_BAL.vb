' Keeps the inherited operador business logic but, after MyBase.New, sets m_CartaPorteOperador_DAL
' to CLS_CartaPorteOperadorSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteOperadorSAT_BAL
    Inherits CLS_CartaPorteOperador_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteOperador_DAL = New CLS_CartaPorteOperadorSAT_DAL()
    End Sub
End Class
