Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_ControlPaginadoVAL_BAL
        Inherits CLS_ControlPaginado_BAL

        Public Sub New()
            MyBase.new
            ' Set after MyBase.New, so the VAL data layer replaces any base value.
            m_ControlPaginado_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_ControlPaginadoVAL_DAL
        End Sub
    End Class
End Namespace
