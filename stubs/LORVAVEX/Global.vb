' Stand-in for the LORVAVEX framework's global state (PROCNASA.GLOBAL and its EVRERA spelling):
' one CONFIG, one user, shared by both spellings.
Namespace LORVAVEX.PROCNASA.[GLOBAL]
    Public Module GlobalVariables
        Public CONFIG As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99("LORVAVEX")
        Public gUsuario As LORVAVEX.PROCNASA.BusinessLayer.CLS_UsuarioInfo
        Public SateliteProductName As String = ""
        Public SateliteProductVersion As String = ""
    End Module
End Namespace

Namespace LORVAVEX.EVRERA.GLOBAL
    Public Module GlobalVariables
        Public Property CONFIG As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99
            Get
                Return LORVAVEX.PROCNASA.GLOBAL.GlobalVariables.CONFIG
            End Get
            Set(value As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99)
                LORVAVEX.PROCNASA.GLOBAL.GlobalVariables.CONFIG = value
            End Set
        End Property
    End Module
End Namespace
