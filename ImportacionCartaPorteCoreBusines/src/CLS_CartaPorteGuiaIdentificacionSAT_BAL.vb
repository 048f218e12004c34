' Keeps the inherited guia identificacion logic but, after MyBase.New, sets
' m_CartaPorteGuiaIdentificacion_DAL to a new CLS_CartaPorteGuiaIdentificacionSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteGuiaIdentificacionSAT_BAL
    Inherits CLS_CartaPorteGuiaIdentificacion_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteGuiaIdentificacion_DAL = New CLS_CartaPorteGuiaIdentificacionSAT_DAL()
    End Sub
End Class
