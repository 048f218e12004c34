Namespace BusinessLayer
    ''' <summary>
    '''     Clase que maneja la lógica de negocios para la Carta Porte Transporte Ferroviario
    ''' </summary>
    Public Class CLS_CartaPorteTransporteFerroviarioSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviario_BAL

        ''' <summary>
        '''     Ctor
        ''' </summary>
        Public Sub New()
            ' Runs after MyBase.New() so the SAT data layer is used, not one set by the base
            ' constructor.
            MyBase.New()
            m_CartaPorteTransporteFerroviario_DAL = New DataLayer.CLS_CartaPorteTransporteFerroviarioSAT_DAL
        End Sub

    End Class
End Namespace
