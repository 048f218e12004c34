''' <summary>
''' Assigns the GDT propietario data layer object to the inherited data-access field once the base
''' constructor has run.
''' </summary>
Public Class CLS_CartaPortePropietarioGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPortePropietario_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPortePropietario_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPortePropietarioGDT_DAL

    End Sub

End Class
