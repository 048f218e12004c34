' Keeps CLS_ControlPaginado_BAL's logic but, after MyBase.New, sets m_ControlPaginado_DAL to the
' SAT data layer.
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_ControlPaginadoSAT_BAL
    Inherits CLS_ControlPaginado_BAL
    Public Sub New()
        MyBase.New()
        m_ControlPaginado_DAL = New CLS_ControlPaginadoSAT_DAL()
    End Sub

End Class
