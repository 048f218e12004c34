Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteNotificadoGDT_BAL

        Inherits CLS_CartaPorteNotificado_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Only storage differs from the base class: inherited calls go through the GDT
            ' data-access object.
            m_CartaPorteNotificado_DAL = New DataLayer.CLS_CartaPorteNotificadoGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
