' Keeps the inherited identification-guide business methods but, once MyBase.new has run, points
' the inherited data-access field at the VAL class.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteGuiaIdentificacionVAL_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_CartaPorteGuiaIdentificacion_BAL

        Public Sub New()
            MyBase.new
            m_CartaPorteGuiaIdentificacion_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPorteGuiaIdentificacionVAL_DAL
        End Sub
    End Class
End Namespace
