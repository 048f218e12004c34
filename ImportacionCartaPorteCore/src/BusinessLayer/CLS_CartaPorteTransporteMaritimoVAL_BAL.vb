' Maritime-transport business logic reused unchanged; the constructor points the inherited
' data-access field at the VAL class after base setup.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteTransporteMaritimoVAL_BAL
        Inherits CLS_CartaPorteTransporteMaritimo_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteTransporteMaritimo_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteTransporteMaritimoVAL_DAL
        End Sub
    End Class
End Namespace
