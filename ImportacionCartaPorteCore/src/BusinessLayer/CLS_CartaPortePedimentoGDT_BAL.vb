Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPortePedimentoGDT_BAL

        Inherits CLS_CartaPortePedimento_BAL
        
#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Only storage differs from the base class: inherited calls go through the GDT
            ' data-access object.
            m_CartaPortePedimento_DAL = New DataLayer.CLS_CartaPortePedimentoGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
