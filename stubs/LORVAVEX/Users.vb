' Stand-in for the LORVAVEX framework's users (table dbUsuarios in the Pass database) and the
' response type of its option server.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_UsuarioInfo
        Public Property Id As Integer
        Public Property Login As String
        Public Property Nombre As String
        Public Property Iniciales As String
    End Class

    Public Class CLS_USUARIO
        Public Shared Function ExistUsuario_(Login As String, Password As String) As Boolean
            Return Convert.ToInt32(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM dbUsuarios WHERE Login = @login AND Password = @password",
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString, New SqlParameter("@login", Login), New SqlParameter("@password", Password))) > 0
        End Function

        Public Shared Function GetUsuaurioByLogin_(Login As String) As CLS_UsuarioInfo
            Dim dt = SqlHelper.ExecuteDatatable("SELECT Id, Login, Nombre, Iniciales FROM dbUsuarios WHERE Login = @login",
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString, New SqlParameter("@login", Login))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New CLS_UsuarioInfo With {.Id = r("Id"), .Login = r("Login"), .Nombre = r("Nombre").ToString(), .Iniciales = r("Iniciales").ToString()}
        End Function
    End Class

    Public Class CLS_ServerZeroClient
        Public Class Response
            Public Property OK As Boolean
            Public Property Description As String
        End Class
    End Class
End Namespace
