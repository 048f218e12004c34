''' <summary>
''' Assigns the GDT notificado data layer object to the inherited field once the base constructor
''' has run.
''' </summary>
Public Class CLS_CartaPorteNotificadoGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteNotificado_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteNotificado_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteNotificadoGDT_DAL

    End Sub

End Class
