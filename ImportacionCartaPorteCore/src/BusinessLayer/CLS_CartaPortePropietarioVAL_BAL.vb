' Inherits the propietario business class and, after MyBase.new runs, assigns the VAL data-access
' class to the inherited field.
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
    Public Class CLS_CartaPortePropietarioVAL_BAL
        Inherits CLS_CartaPortePropietario_BAL

        Public Sub New()
            MyBase.new
            m_CartaPortePropietario_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_CartaPortePropietarioVAL_DAL
        End Sub
    End Class
End Namespace
