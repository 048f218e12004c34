' Replaces the inherited m_CartaPorteMercancia_DAL with a CLS_CartaPorteMercanciaVAL_DAL at
' construction, so base-class methods using that field go through it.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports System.Data.SqlClient
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteMercanciaVAL_BAL
    Inherits CLS_CartaPorteMercancia_BAL

    Public Sub New()

        m_CartaPorteMercancia_DAL = New CLS_CartaPorteMercanciaVAL_DAL()

    End Sub

End Class
