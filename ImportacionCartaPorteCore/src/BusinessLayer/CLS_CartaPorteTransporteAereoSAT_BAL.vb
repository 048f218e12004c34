Namespace BusinessLayer
    ''' <summary>
    '''     Clase que maneja la lógica de negocios para la Carta Porte Transporte Aéreo
    ''' </summary>
    Public Class CLS_CartaPorteTransporteAereoSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteAereo_BAL

        ''' <summary>
        '''     Ctor
        ''' </summary>
        Public Sub New()
            ' Swaps in the SAT data layer after base construction, so inherited members work
            ' against it.
            MyBase.New()
            m_CartaPorteTransporteAereo_DAL = New DataLayer.CLS_CartaPorteTransporteAereoSAT_DAL()
        End Sub

    End Class
End Namespace
