Namespace BusinessLayer
    ''' <summary>
    ''' Clase que maneja la capa lógica para la carta porte operador AUDITANET
    ''' </summary>
    Public Class CLS_CartaPorteOperadorSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteOperador_BAL

        ''' <summary>
        ''' The base constructor runs first, and then the SAT data layer replaces the inherited
        ''' field.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_CartaPorteOperador_DAL = New DataLayer.CLS_CartaPorteOperadorSAT_DAL
        End Sub
    End Class
End Namespace
