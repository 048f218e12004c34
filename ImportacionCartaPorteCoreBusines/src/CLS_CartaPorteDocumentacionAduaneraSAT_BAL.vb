' Reuses CLS_CartaPorteDocumentacionAduanera_BAL unchanged, except that once MyBase.New returns,
' m_CartaPorteDocumentacionAduanera_DAL holds a new CLS_CartaPorteDocumentacionAduaneraSAT_DAL.
Imports CartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer

Public Class CLS_CartaPorteDocumentacionAduaneraSAT_BAL
    Inherits CLS_CartaPorteDocumentacionAduanera_BAL
    Public Sub New()
        MyBase.New()
        m_CartaPorteDocumentacionAduanera_DAL = New CLS_CartaPorteDocumentacionAduaneraSAT_DAL()
    End Sub
End Class
