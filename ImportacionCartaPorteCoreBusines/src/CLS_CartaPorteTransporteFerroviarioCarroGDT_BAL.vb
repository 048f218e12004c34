''' <summary>
''' Assigns the GDT railcar data layer object to the inherited data-access field, after the base
''' constructor, so this railcar variant stores through the GDT layer.
''' </summary>
Public Class CLS_CartaPorteTransporteFerroviarioCarroGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviarioCarro_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteTransporteFerroviarioCarro_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteTransporteFerroviarioCarroGDT_DAL

    End Sub

End Class
