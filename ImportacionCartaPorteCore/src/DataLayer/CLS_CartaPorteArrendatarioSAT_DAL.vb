' Reuses CLS_CartaPorteArrendatario_DAL unchanged except for BookName, which is the inherited name
' followed by "SAT".
Imports CartaPorteCore.DataLayer

Namespace DataLayer

    Public Class CLS_CartaPorteArrendatarioSAT_DAL
        Inherits CLS_CartaPorteArrendatario_DAL

        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "SAT"
            End Get
        End Property

    End Class
End Namespace
