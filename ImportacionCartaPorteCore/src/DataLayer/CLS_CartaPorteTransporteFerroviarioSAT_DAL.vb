' Inherits CLS_CartaPorteTransporteFerroviario_DAL and changes only BookName, appending "SAT" to
' the value from the base class.
Imports CartaPorteCore.DataLayer

Namespace DataLayer

    Public Class CLS_CartaPorteTransporteFerroviarioSAT_DAL
        Inherits CLS_CartaPorteTransporteFerroviario_DAL

        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "SAT"
            End Get
        End Property
    End Class
End Namespace
