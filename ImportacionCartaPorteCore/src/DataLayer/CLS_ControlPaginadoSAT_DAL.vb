' Overrides BookName but returns the inherited value as is, so it behaves exactly like
' CLS_ControlPaginado_DAL.
Namespace DataLayer

    Public Class CLS_ControlPaginadoSAT_DAL
        Inherits CLS_ControlPaginado_DAL

        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName
            End Get
        End Property

    End Class
End Namespace
