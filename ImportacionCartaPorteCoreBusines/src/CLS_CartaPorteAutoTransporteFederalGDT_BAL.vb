''' <summary>
''' Assigns the GDT federal auto-transport data layer object to the inherited data-access field once
''' the base constructor has run.
''' </summary>
Public Class CLS_CartaPorteAutoTransporteFederalGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteAutoTransporteFederal_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteAutoTransporteFederal_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteAutoTransporteFederalGDT_DAL

    End Sub

End Class
