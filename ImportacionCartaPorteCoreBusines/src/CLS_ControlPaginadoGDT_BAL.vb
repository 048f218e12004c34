' Specialises the paging business object by placing CLS_ControlPaginadoGDT_DAL in the base class's
' data-access field for inherited members.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_ControlPaginadoGDT_BAL
    Inherits CLS_ControlPaginado_BAL


    Public Sub New()

        MyBase.m_ControlPaginado_DAL = New CLS_ControlPaginadoGDT_DAL
    End Sub

End Class
