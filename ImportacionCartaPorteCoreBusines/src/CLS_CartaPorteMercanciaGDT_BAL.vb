''' <summary>
''' Assigns the GDT mercancía data layer object to the inherited field once the base constructor has
''' run.
''' </summary>
Public Class CLS_CartaPorteMercanciaGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteMercancia_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteMercancia_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteMercanciaGDT_DAL

    End Sub

End Class
