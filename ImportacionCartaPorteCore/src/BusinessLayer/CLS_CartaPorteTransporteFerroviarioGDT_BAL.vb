' Keeps the inherited business logic while wiring it to the GDT data-access class.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteTransporteFerroviarioGDT_BAL

        Inherits CLS_CartaPorteTransporteFerroviario_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Because the base constructor has already run, this replaces any earlier value of the
            ' field.
            m_CartaPorteTransporteFerroviario_DAL = New DataLayer.CLS_CartaPorteTransporteFerroviarioGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
