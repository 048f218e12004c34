' Runs one request given as an argument string. It parses the login, password, option key and
' extra parameters, loads the configuration, and authenticates the user. It then passes the
' upper-cased key to the overridable MenuOptions. Configuration and the logged-in user are held in
' shared globals (CONFIG, gUsuario), so a configuration loaded by one call is reused by later
' calls. Any exception gets the name of each step it passed through as a prefix, and ExecuteOption
' turns it into a Response with OK False and the message as Description.
Imports System.IO
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Classes

    Public Class CLS_BaseExecute

        ''' <summary>
        ''' VerifyParameters fills this from the fourth token on, and derived classes read it.
        ''' Entries are appended and this class never clears the list.
        ''' </summary>
        Protected ParameterList As New List(Of String)

        Protected ReadOnly Property Id As String
        Protected ReadOnly Property ExecutionPath As String

        ''' <summary>
        ''' Esto debe de estar sobreescrito
        ''' </summary>
        Protected Overridable ReadOnly Property ProductName As String
            Get
                ' LoadConfig copies this default into SateliteProductName and
                ' CONFIG.CLAVE_SISTEMA.
                Return "Minetra"
            End Get
        End Property

        ''' <summary>
        ''' LoadConfig passes this to the CLS_Config99 constructor when it builds the configuration.
        ''' </summary>
        Protected Overridable ReadOnly Property FileSysName As String
            Get
                Return "LORVAVEX"
            End Get
        End Property

        ''' <summary>
        ''' Expects space-separated tokens: login, password, option key, then extra parameters. For
        ''' example, "usr pwd icaa [ProjectId=7]" logs in usr, returns "ICAA" and adds
        ''' "[ProjectId=7]" to ParameterList. The split uses single spaces, so doubled spaces
        ''' produce empty tokens that still count as positions.
        ''' </summary>
        Private Function VerifyParameters(Args As String, Path As String) As String
            Try

                If String.IsNullOrWhiteSpace(Args) Then
                    Throw New Exception("No se recibieron los parámetros necesarios")
                End If

                Dim arrArgs = Args.Split(" "c)

                If arrArgs Is Nothing OrElse arrArgs.Length < 2 Then
                    Throw New Exception("No se recibieron las credenciales del usuario.")
                End If

                If arrArgs Is Nothing OrElse arrArgs.Length < 3 Then
                    Throw New Exception("No se recibió la opción a ejecutar.")
                End If

                If ParameterList Is Nothing Then ParameterList = New List(Of String)

                For i As Integer = 3 To arrArgs.Length - 1
                    ParameterList.Add(arrArgs(i))
                Next

                ' The configuration must load before Login, because Login checks the database
                ' connection through CONFIG.SystemConnectionString.
                LoadConfig(Path)

                Login(arrArgs(0), arrArgs(1))

                Return arrArgs(2).ToUpper().Trim()

            Catch ex As Exception
                ' Inner messages keep their own prefix, so a failed login reads "VerifyParameters:
                ' Login: ...".
                Throw New Exception($"VerifyParameters: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Only builds CONFIG when it is missing or has no system connection string, so once a
        ''' configuration is loaded the Path of a later call has no effect. Product name and version
        ''' are still set on every call.
        ''' </summary>
        Private Sub LoadConfig(Path As String)
            Try

                SateliteProductName = ProductName
                SateliteProductVersion = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileVersion

                If CONFIG Is Nothing OrElse String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then

                    If String.IsNullOrWhiteSpace(Path) Then
                        CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99(FileSysName)
                    Else
                        CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99(FileSysName, Path)
                    End If

                    CONFIG.Read()

                    CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
                    CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                    CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

                    CONFIG.CLAVE_SISTEMA = SateliteProductName

                End If

            Catch ex As Exception
                Throw New Exception($"LoadConfig: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' The steps run in order: connection first, then presence of credentials, then the lookup.
        ''' A whitespace-only password passes the presence check, because only the login is tested
        ''' for whitespace.
        ''' </summary>
        Private Sub Login(Login As String, Password As String)
            Try
                If Not SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString) Then
                    Throw New Exception("No fue posible conectarse a la base de datos.")
                End If

                If String.IsNullOrWhiteSpace(Login) OrElse String.IsNullOrEmpty(Password) Then
                    Throw New Exception("No se recibieron las credenciales del usuario.")
                End If

                If CLS_USUARIO.ExistUsuario_(Login, Password) Then
                    gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(Login)
                Else
                    Throw New Exception("El usuario especificado no existe, favor de verificar los datos.")
                End If

            Catch ex As Exception
                Throw New Exception($"Login: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Each ExecuteOption call creates a new instance. Derived classes set OK and Description
        ''' on that same instance before it is returned.
        ''' </summary>
        Private _Response As CLS_ServerZeroClient.Response
        Protected ReadOnly Property Response As CLS_ServerZeroClient.Response
            Get
                Return _Response
            End Get
        End Property

        ''' <summary>
        ''' Id and Path are stored before parsing, so derived MenuOptions code can read them through
        ''' the Id and ExecutionPath properties.
        ''' </summary>
        Public Function ExecuteOption(Id As String, Args As String, Path As String) As CLS_ServerZeroClient.Response
            _Response = New CLS_ServerZeroClient.Response()

            Try

                _Id = Id
                _ExecutionPath = Path

                MenuOptions(VerifyParameters(Args, Path))

            Catch ex As Exception
                If _Response Is Nothing Then _Response = New CLS_ServerZeroClient.Response()

                _Response.OK = False
                _Response.Description = ex.Message

            Finally
                If _Response Is Nothing Then
                    _Response = New CLS_ServerZeroClient.Response()
                    _Response.OK = False
                    _Response.Description = "Error no especificado."
                End If
            End Try

            Return _Response

        End Function

        ''' <summary>
        ''' Esto se puede especificar desde la clase derivada del formulario
        ''' </summary>
        ''' <param name="OptionKey"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub MenuOptions(OptionKey As String)
            ' If this base version is reached, ExecuteOption reports a failed Response with this
            ' message.
            Throw New NotImplementedException("No se ha implementado el menú de opciones")
        End Sub

    End Class

End Namespace
