' Replaces the inherited m_CartaPorteUbicacion_DAL with a CLS_CartaPorteUbicacionVAL_DAL at
' construction, so base-class logic using that field goes through it.
Imports System.Data.SqlClient
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaporteUbicacionVAL_BAL
    Inherits CLS_CartaPorteUbicacion_BAL

    Public Sub New()

        m_CartaPorteUbicacion_DAL = New CLS_CartaPorteUbicacionVAL_DAL()

    End Sub

End Class
