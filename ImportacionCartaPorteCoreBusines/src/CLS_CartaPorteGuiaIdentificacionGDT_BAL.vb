''' <summary>
''' Assigns the GDT guía de identificación data layer object to the inherited data-access field once
''' the base constructor has run.
''' </summary>
Public Class CLS_CartaPorteGuiaIdentificacionGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteGuiaIdentificacion_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteGuiaIdentificacion_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteGuiaIdentificacionGDT_DAL

    End Sub

End Class
