' Keeps the inherited complemento business logic but, after MyBase.New, sets
' m_ComplementoCartaPorte_DAL to CLS_ComplementoCartaPorteSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_ComplementoCartaPorteSAT_BAL
    Inherits CLS_ComplementoCartaPorte_BAL
    Public Sub New()
        MyBase.New()
        m_ComplementoCartaPorte_DAL = New CLS_ComplementoCartaPorteSAT_DAL()
    End Sub
End Class
