' Points the inherited pagination-control logic at the GDT data-access class, overriding the base
' constructor's choice.
Namespace BusinessLayer

    Public Class CLS_ControlPaginadoGDT_BAL
        Inherits CLS_ControlPaginado_BAL

#Region "CONSTRUCTOR"

        Public Sub New()

            m_ControlPaginado_DAL = New DataLayer.CLS_ControlPaginadoGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
