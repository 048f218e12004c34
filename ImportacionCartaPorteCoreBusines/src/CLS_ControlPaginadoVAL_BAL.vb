Imports System.Data.SqlClient
Imports CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DevelopmentTools
Imports ImportacionCartaPorteCore.DataLayer

''' <summary>
''' Reuses CLS_ControlPaginado_BAL unchanged and only replaces its inherited m_ControlPaginado_DAL
''' with a CLS_ControlPaginadoVAL_DAL instance.
''' </summary>
Public Class CLS_ControlPaginadoVAL_BAL
    Inherits CLS_ControlPaginado_BAL

    Public Sub New()

        ' This runs after the base constructor, so any value the base class put in the field is
        ' replaced.
        m_ControlPaginado_DAL = New CLS_ControlPaginadoVAL_DAL()

    End Sub
End Class
