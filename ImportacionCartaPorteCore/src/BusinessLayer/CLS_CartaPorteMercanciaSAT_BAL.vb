Namespace BusinessLayer
    ''' <summary>
    '''     Clase que maneja la lógica de negocios para la Carta Porte Mercancia
    ''' </summary>
    Public Class CLS_CartaPorteMercanciaSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteMercancia_BAL

        ''' <summary>
        ''' Assigned after MyBase.New() so the finished base constructor cannot leave a different
        ''' data layer in place.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_CartaPorteMercancia_DAL = New DataLayer.CLS_CartaPorteMercanciaSAT_DAL
        End Sub
    End Class
End Namespace
