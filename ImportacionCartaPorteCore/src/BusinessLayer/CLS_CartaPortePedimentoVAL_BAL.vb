' Pedimento business logic from CartaPorteCore, with its data-access field set to the VAL class
' once the base constructor finishes.
Imports CartaPorteCore.BusinessLayer
Namespace BusinessLayer
    Public Class CLS_CartaPortePedimentoVAL_BAL
        Inherits CLS_CartaPortePedimento_BAL

        Public Sub New()
            MyBase.new
            m_CartaPortePedimento_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPortePedimentoVAL_DAL
        End Sub
    End Class
End Namespace
