' Holds eModuleName, whose first member, NINGUNO, has value 0 and is the enum's default.
Namespace General
Public Class CLS_Enumeradores
    Public Enum eModuleName
        NINGUNO
        AUDITANET
        GUARDATA
        VALIDANET
    End Enum
End Class
End Namespace
