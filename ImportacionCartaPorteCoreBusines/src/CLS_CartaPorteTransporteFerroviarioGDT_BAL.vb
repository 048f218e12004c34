''' <summary>
''' Assigns the GDT rail-transport data layer object to the inherited data-access field once the
''' base constructor has run.
''' </summary>
Public Class CLS_CartaPorteTransporteFerroviarioGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviario_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteTransporteFerroviario_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteTransporteFerroviarioGDT_DAL

    End Sub

End Class
