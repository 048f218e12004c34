Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaporteUbicacionGDT_BAL

        Inherits CLS_CartaPorteUbicacion_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Swapping the data-access object routes every inherited base-class operation to the
            ' GDT tables.
            m_CartaPorteUbicacion_DAL = New DataLayer.CLS_CartaPorteUbicacionGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
