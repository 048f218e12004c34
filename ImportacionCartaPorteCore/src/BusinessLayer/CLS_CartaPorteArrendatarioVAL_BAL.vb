' Reuses the arrendatario business logic from CartaPorteCore, but after the base constructor runs
' it swaps in the VAL data-access class.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteArrendatarioVAL_BAL
        Inherits CLS_CartaPorteArrendatario_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteArrendatario_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteArrendatarioVAL_DAL
        End Sub
    End Class
End Namespace
