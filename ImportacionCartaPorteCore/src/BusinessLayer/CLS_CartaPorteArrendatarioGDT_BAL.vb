Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteArrendatarioGDT_BAL

        Inherits CLS_CartaPorteArrendatario_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Swapping the data-access object here routes every inherited base-class operation to
            ' the GDT tables.
            m_CartaPorteArrendatario_DAL = New DataLayer.CLS_CartaPorteArrendatarioGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
