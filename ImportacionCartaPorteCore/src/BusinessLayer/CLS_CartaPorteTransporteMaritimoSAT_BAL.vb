Namespace BusinessLayer
    ''' <summary>
    '''     Clase que maneja la lógica de negocios para la Carta Porte Transporte Maritimo
    ''' </summary>
    Public Class CLS_CartaPorteTransporteMaritimoSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteMaritimo_BAL

        ''' <summary>
        ''' Constructor that points the inherited data access at the SAT layer once the base is
        ''' built.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_CartaPorteTransporteMaritimo_DAL = New DataLayer.CLS_CartaPorteTransporteMaritimoSAT_DAL
        End Sub
    End Class
End Namespace
