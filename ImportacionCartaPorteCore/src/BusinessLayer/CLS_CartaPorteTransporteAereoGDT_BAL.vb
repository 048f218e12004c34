' Leaves the inherited business logic as is and routes it to the GDT data-access class.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer

    Public Class CLS_CartaPorteTransporteAereoGDT_BAL

        Inherits CLS_CartaPorteTransporteAereo_BAL

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inicializa instancia de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' Overwrites whatever the implicit base constructor call put in this field.
            m_CartaPorteTransporteAereo_DAL = New DataLayer.CLS_CartaPorteTransporteAereoGDT_DAL

        End Sub

#End Region 'CONSTRUCTOR

    End Class

End Namespace
