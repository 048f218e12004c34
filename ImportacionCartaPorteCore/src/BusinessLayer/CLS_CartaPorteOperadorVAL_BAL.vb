' Inherits the operador business class; the constructor replaces the base data-access object with
' the VAL version after MyBase.new.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteOperadorVAL_BAL
        Inherits CLS_CartaPorteOperador_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteOperador_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteOperadorVAL_DAL
        End Sub
    End Class
End Namespace
