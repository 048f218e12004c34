' Keeps the inherited business logic and points it at the GDT data-access class.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteAutoTransporteFederalGDT_BAL

        Inherits CLS_CartaPorteAutoTransporteFederal_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Runs after the base constructor, so this overrides any data-access object assigned
            ' there.
            m_CartaPorteAutoTransporteFederal_DAL = New DataLayer.CLS_CartaPorteAutoTransporteFederalGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
