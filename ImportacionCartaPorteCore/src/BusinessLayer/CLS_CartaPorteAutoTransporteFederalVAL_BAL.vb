' Reuses the federal auto-transport business logic unchanged; the constructor only replaces the
' inherited data-access object with its VAL counterpart.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteAutoTransporteFederalVAL_BAL
        Inherits CLS_CartaPorteAutoTransporteFederal_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteAutoTransporteFederal_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteAutoTransporteFederalVAL_DAL
        End Sub
    End Class
End Namespace
