' Reuses the base arrendatario business logic, but puts the SAT-specific data-access object in its
' place when constructed.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Namespace BusinessLayer
    Public Class CLS_CartaPorteArrendatarioSAT_BAL
        Inherits CLS_CartaPorteArrendatario_BAL

        Sub New()
            MyBase.New()
            m_CartaPorteArrendatario_DAL = New CLS_CartaPorteArrendatarioSAT_DAL
        End Sub

    End Class
End Namespace
