' Air-transport business logic reused as is; the constructor replaces the base data-access object
' with the VAL class after base setup.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteTransporteAereoVAL_BAL
        Inherits CLS_CartaPorteTransporteAereo_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteTransporteAereo_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteTransporteAereoVAL_DAL
        End Sub
    End Class
End Namespace
