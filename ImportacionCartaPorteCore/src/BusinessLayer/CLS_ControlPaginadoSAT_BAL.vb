' Reuses the inherited paging-control logic and points it at the SAT data-access object after base
' construction.
Namespace BusinessLayer
    Public Class CLS_ControlPaginadoSAT_BAL
        Inherits CLS_ControlPaginado_BAL

        Public Sub New()
            MyBase.New()
            m_ControlPaginado_DAL = New DataLayer.CLS_ControlPaginadoSAT_DAL
        End Sub

    End Class
End Namespace
