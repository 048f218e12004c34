Namespace BusinessLayer
    ''' <summary>
    ''' Clase que maneja la capa lógica para la carta porte propietario AUDITANET
    ''' </summary>
    Public Class CLS_CartaPortePropietarioSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPortePropietario_BAL

        ''' <summary>
        ''' Ctor
        ''' </summary>
        Public Sub New()
            ' Order matters here: after MyBase.New(), the SAT data layer overrides whatever the
            ' base constructor set.
            MyBase.New()
            m_CartaPortePropietario_DAL = New DataLayer.CLS_CartaPortePropietarioSAT_DAL
        End Sub

    End Class
End Namespace
