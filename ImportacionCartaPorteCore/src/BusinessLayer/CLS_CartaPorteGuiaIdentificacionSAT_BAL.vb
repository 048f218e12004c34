Namespace BusinessLayer
    ''' <summary>
    '''     Clase que maneja la lógica de negocios para la Carta Porte Guia Identificación
    ''' </summary>
    Public Class CLS_CartaPorteGuiaIdentificacionSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteGuiaIdentificacion_BAL

        ''' <summary>
        ''' Constructor that replaces the inherited data access with the SAT one after the base
        ''' constructor has run.
        ''' </summary>
        Public Sub New()
            MyBase.New
            m_CartaPorteGuiaIdentificacion_DAL = New DataLayer.CLS_CartaPorteGuiaIdentificacionSAT_DAL()
        End Sub
    End Class
End Namespace
