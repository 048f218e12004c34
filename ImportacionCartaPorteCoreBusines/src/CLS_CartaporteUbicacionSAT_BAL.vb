' Keeps the inherited ubicacion business logic but, after MyBase.New, sets
' m_CartaPorteUbicacion_DAL to CLS_CartaPorteUbicacionSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaporteUbicacionSAT_BAL
    Inherits CLS_CartaPorteUbicacion_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteUbicacion_DAL = New CLS_CartaPorteUbicacionSAT_DAL()
    End Sub
End Class
