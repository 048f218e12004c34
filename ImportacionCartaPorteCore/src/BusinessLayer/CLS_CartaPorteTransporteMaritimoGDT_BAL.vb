' Reuses the base business logic and swaps in the GDT data-access class.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteTransporteMaritimoGDT_BAL

        Inherits CLS_CartaPorteTransporteMaritimo_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Set after the base constructor completes, so it overrides any data-access object
            ' chosen there.
            m_CartaPorteTransporteMaritimo_DAL = New DataLayer.CLS_CartaPorteTransporteMaritimoGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
