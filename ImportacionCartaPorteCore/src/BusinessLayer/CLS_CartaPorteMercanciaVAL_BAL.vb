' Mercancia business logic from CartaPorteCore, whose data-access field is reassigned to the VAL
' class after base construction.
Imports CartaPorteCore.BusinessLayer
Namespace BusinessLayer
    Public Class CLS_CartaPorteMercanciaVAL_BAL
        Inherits CLS_CartaPorteMercancia_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteMercancia_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteMercanciaVAL_DAL
        End Sub
    End Class
End Namespace
