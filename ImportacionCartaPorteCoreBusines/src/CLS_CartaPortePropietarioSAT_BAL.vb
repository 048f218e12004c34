' Keeps the inherited propietario business logic but, after MyBase.New, sets
' m_CartaPortePropietario_DAL to CLS_CartaPortePropietarioSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPortePropietarioSAT_BAL
    Inherits CLS_CartaPortePropietario_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPortePropietario_DAL = New CLS_CartaPortePropietarioSAT_DAL()
    End Sub
End Class
