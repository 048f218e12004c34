' Sets the inherited m_CartaPortePropietario_DAL to a CLS_CartaPortePropietarioVAL_DAL when
' constructed, redirecting base-class logic that uses that field.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPortePropietarioVAL_BAL
    Inherits CLS_CartaPortePropietario_BAL

    Public Sub New()
        m_CartaPortePropietario_DAL = New CLS_CartaPortePropietarioVAL_DAL()
    End Sub

End Class
