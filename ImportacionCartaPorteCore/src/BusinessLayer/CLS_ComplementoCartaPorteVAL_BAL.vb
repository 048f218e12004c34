' Complement business logic from CartaPorteCore, whose data-access field is set to the VAL class
' once the base constructor has run.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_ComplementoCartaPorteVAL_BAL
        Inherits CLS_ComplementoCartaPorte_BAL

        Public Sub New()
            MyBase.new
            m_ComplementoCartaPorte_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_ComplementoCartaPorteVAL_DAL
        End Sub
    End Class
End Namespace
