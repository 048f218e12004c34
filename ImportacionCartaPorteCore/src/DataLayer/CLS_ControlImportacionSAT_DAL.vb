' Inherits CLS_ControlImportacion_DAL and changes only BookName, which is the inherited value
' followed by "SAT".
Namespace DataLayer

    Public Class CLS_ControlImportacionSAT_DAL
        Inherits CLS_ControlImportacion_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "SAT"
            End Get
        End Property

    End Class
End Namespace
