' Inherits the ubicacion business class and, after MyBase.new, replaces its data-access object
' with the VAL version.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaporteUbicacionVAL_BAL
        Inherits CLS_CartaPorteUbicacion_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteUbicacion_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteUbicacionVAL_DAL
        End Sub

    End Class
End Namespace
