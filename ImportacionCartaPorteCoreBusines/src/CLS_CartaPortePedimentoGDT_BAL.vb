''' <summary>
''' Assigns the GDT pedimento data layer object to the inherited field once the base constructor has
''' run.
''' </summary>
Public Class CLS_CartaPortePedimentoGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_CartaPortePedimento_BAL

    Public Sub New()
        MyBase.New()

        Me.m_CartaPortePedimento_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPortePedimentoGDT_DAL

    End Sub

End Class
