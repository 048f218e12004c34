' Reuses CLS_CartaPortePedimento_DAL unchanged except for BookName, which is the inherited name
' followed by "SAT".
Imports CartaPorteCore.DataLayer

Namespace DataLayer

    Public Class CLS_CartaPortePedimentoSAT_DAL
        Inherits CLS_CartaPortePedimento_DAL

        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "SAT"
            End Get
        End Property
    End Class
End Namespace
