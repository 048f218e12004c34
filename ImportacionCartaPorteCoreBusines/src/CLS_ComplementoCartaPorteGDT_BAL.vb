''' <summary>
''' Assigns the GDT complement header data layer object to the inherited data-access field once the
''' base constructor has run.
''' </summary>
Public Class CLS_ComplementoCartaPorteGDT_BAL
    Inherits CartaPorteCore.BusinessLayer.CLS_ComplementoCartaPorte_BAL

    Public Sub New()
        MyBase.New()

        Me.m_ComplementoCartaPorte_DAL = New ImportacionCartaPorteCore.DataLayer.CLS_ComplementoCartaPorteGDT_DAL

    End Sub

End Class
