''' <summary>
''' Assigns the GDT ubicación data layer object to the inherited field once the base constructor has
''' run.
''' </summary>
Public Class CLS_CartaporteUbicacionGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteUbicacion_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteUbicacion_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteUbicacionGDT_DAL

    End Sub

End Class
