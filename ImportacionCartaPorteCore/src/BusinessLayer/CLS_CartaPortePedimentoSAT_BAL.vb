Namespace BusinessLayer
    ''' <summary>
    ''' Clase que maneja la capa lógica para la Carta Porte Pedimento AUDITANET
    ''' </summary>
    Public Class CLS_CartaPortePedimentoSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPortePedimento_BAL

        ''' <summary>
        ''' Ctor
        ''' </summary>
        Sub New()
            ' Must follow MyBase.New() so the SAT data layer is the one the inherited members use.
            MyBase.New()
            m_CartaPortePedimento_DAL = New DataLayer.CLS_CartaPortePedimentoSAT_DAL()
        End Sub

    End Class
End Namespace
