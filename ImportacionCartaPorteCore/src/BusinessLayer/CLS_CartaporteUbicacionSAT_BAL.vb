Namespace BusinessLayer
    ''' <summary>
    ''' Clase que maneja la capa lógica para la carta porte ubicación AUDITANET
    ''' </summary>
    Public Class CLS_CartaporteUbicacionSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteUbicacion_BAL

        ''' <summary>
        ''' The SAT data layer replaces the inherited field once the base constructor finishes.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_CartaPorteUbicacion_DAL = New DataLayer.CLS_CartaPorteUbicacionSAT_DAL
        End Sub

    End Class
End Namespace
