Namespace BusinessLayer
    ''' <summary>
    ''' Clase que maneja la capa lógica para la carta porte transporte federal AUDITANET
    ''' </summary>
    Public Class CLS_CartaPorteAutoTransporteFederalSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteAutoTransporteFederal_BAL

        ''' <summary>
        ''' ctor
        ''' </summary>
        Public Sub New()
            ' Runs after MyBase.New() so the SAT data layer replaces whatever the base constructor
            ' assigned.
            MyBase.New()
            m_CartaPorteAutoTransporteFederal_DAL = New DataLayer.CLS_CartaPorteAutoTransporteFederalSAT_DAL()
        End Sub

    End Class
End Namespace
