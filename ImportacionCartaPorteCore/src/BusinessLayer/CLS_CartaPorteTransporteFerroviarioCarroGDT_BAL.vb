' Inherits all business logic and only substitutes the GDT data-access class for the base field.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteTransporteFerroviarioCarroGDT_BAL

        Inherits CLS_CartaPorteTransporteFerroviarioCarro_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Executes after the base constructor, so any data-access object assigned there is
            ' replaced.
            m_CartaPorteTransporteFerroviarioCarro_DAL = New DataLayer.CLS_CartaPorteTransporteFerroviarioCarroGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
