' Replaces the inherited m_CartaPortePedimento_DAL with a new CLS_CartaPortePedimentoVAL_DAL, so
' base-class methods using that field go through it.
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports System.Data.SqlClient
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPortePedimentoVAL_BAL
    Inherits CLS_CartaPortePedimento_BAL

    Public Sub New()

        m_CartaPortePedimento_DAL = New CLS_CartaPortePedimentoVAL_DAL()

    End Sub

End Class
