' Inherits the rail-car business class unchanged, except that the constructor swaps the inherited
' data-access field to the VAL class after MyBase.new.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteTransporteFerroviarioCarroVAL_BAL
        Inherits CLS_CartaPorteTransporteFerroviarioCarro_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteTransporteFerroviarioCarro_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteTransporteFerroviarioCarroVAL_DAL
        End Sub
    End Class
End Namespace
