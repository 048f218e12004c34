' Reuses the inherited rail-car business logic but points it at an SAT-specific data-access
' object.
Namespace BusinessLayer
    Public Class CLS_CartaPorteTransporteFerroviarioCarroSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviarioCarro_BAL

        ''' <summary>
        '''     Ctor
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Assigned after MyBase.New, so it overrides any value the base constructor set.
            m_CartaPorteTransporteFerroviarioCarro_DAL = New DataLayer.CLS_CartaPorteTransporteFerroviarioCarroSAT_DAL
        End Sub

    End Class
End Namespace
