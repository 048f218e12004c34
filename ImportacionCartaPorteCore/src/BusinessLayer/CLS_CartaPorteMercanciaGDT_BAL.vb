Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteMercanciaGDT_BAL

        Inherits CLS_CartaPorteMercancia_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Swapping the data-access object routes every inherited base-class operation to the
            ' GDT tables.
            m_CartaPorteMercancia_DAL = New DataLayer.CLS_CartaPorteMercanciaGDT_DAL
            
        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
