''' <summary>
''' Assigns the GDT maritime-transport data layer object to the inherited data-access field once the
''' base constructor has run.
''' </summary>
Public Class CLS_CartaPorteTransporteMaritimoGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteMaritimo_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteTransporteMaritimo_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteTransporteMaritimoGDT_DAL

    End Sub

End Class
