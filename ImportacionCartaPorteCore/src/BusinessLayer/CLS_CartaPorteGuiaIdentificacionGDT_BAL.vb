' Reuses the inherited business logic unchanged, binding it to the GDT data-access class.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteGuiaIdentificacionGDT_BAL

        Inherits CLS_CartaPorteGuiaIdentificacion_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' The base constructor runs first, so this assignment replaces any data-access object
            ' it set.
            m_CartaPorteGuiaIdentificacion_DAL = New DataLayer.CLS_CartaPorteGuiaIdentificacionGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
