''' <summary>
''' Assigns the GDT air-transport data layer object to the inherited data-access field once the base
''' constructor has run.
''' </summary>
Public Class CLS_CartaPorteTransporteAereoGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteAereo_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteTransporteAereo_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteTransporteAereoGDT_DAL

    End Sub

End Class
