Namespace BusinessLayer
    ''' <summary>
    '''     Clase que maneja la lógica de negocios para el Complemento Carta Porte
    ''' </summary>
    Public Class CLS_ComplementoCartaPorteSAT_BAL
        Inherits CartaPorteCore.BusinessLayer.CLS_ComplementoCartaPorte_BAL

        ''' <summary>
        ''' Sets the inherited data access to the SAT version after MyBase.New() has run.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_ComplementoCartaPorte_DAL = New DataLayer.CLS_ComplementoCartaPorteSAT_DAL()
        End Sub
    End Class
End Namespace
