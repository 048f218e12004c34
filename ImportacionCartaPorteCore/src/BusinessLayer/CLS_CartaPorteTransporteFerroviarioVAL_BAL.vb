' Rail-transport business logic from CartaPorteCore; after the base constructor runs, its
' data-access field is reassigned to the VAL class.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteTransporteFerroviarioVAL_BAL
        Inherits CLS_CartaPorteTransporteFerroviario_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteTransporteFerroviario_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteTransporteFerroviarioVAL_DAL
        End Sub
    End Class
End Namespace
