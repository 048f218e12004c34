' Inherits CLS_CartaPorteTransporteFerroviarioCarro_DAL and changes only BookName, which becomes
' the base class value followed by "SAT".
Imports CartaPorteCore.DataLayer

Namespace DataLayer

    Public Class CLS_CartaPorteTransporteFerroviarioCarroSAT_DAL
        Inherits CLS_CartaPorteTransporteFerroviarioCarro_DAL

        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "SAT"
            End Get
        End Property
    End Class
End Namespace
