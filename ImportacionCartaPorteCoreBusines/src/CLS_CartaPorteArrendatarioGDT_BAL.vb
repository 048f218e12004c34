''' <summary>
''' Assigns the GDT arrendatario data layer object to the inherited data-access field once the base
''' constructor has run.
''' </summary>
Public Class CLS_CartaPorteArrendatarioGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteArrendatario_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteArrendatario_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteArrendatarioGDT_DAL

    End Sub

End Class
