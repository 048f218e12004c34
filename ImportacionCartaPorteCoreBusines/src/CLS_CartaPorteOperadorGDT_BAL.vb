''' <summary>
''' Assigns the GDT operador data layer object to the inherited field once the base constructor has
''' run.
''' </summary>
Public Class CLS_CartaPorteOperadorGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteOperador_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPorteOperador_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteOperadorGDT_DAL

    End Sub

End Class
