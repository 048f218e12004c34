' Dispatches the option key from CLS_BaseExecute to import or control-registration work for three
' modules, each step done by a business-layer class created per call. Before dispatch, MenuOptions
' makes sure a Temp folder exists. When a "[ProjectId=n]" parameter is present,
' VerifySelectProject loads that project's settings into the global CONFIG and the parameter is
' then removed from ParameterList. The user has already been authenticated against the initially
' loaded configuration, so the project switch only affects the work done after it. Results go
' through the inherited Response, and any exception that escapes becomes a failed Response in
' ExecuteOption.
Imports System.IO
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports ImportacionCartaPorteCore.BusinessLayer
Imports ImportacionCartaPorteCore.General

Namespace Classes

    Public Class CLS_Execute
        Inherits CLS_BaseExecute

        ''' <summary>
        ''' This value becomes SateliteProductName and the initial CONFIG.CLAVE_SISTEMA. A project
        ''' switch later replaces CLAVE_SISTEMA with My.Resources.ProgramName.
        ''' </summary>
        Protected Overrides ReadOnly Property ProductName As String
            Get
                Return "ImportacionCartaPorte"
            End Get
        End Property

        ''' <summary>
        ''' Esto se puede especificar desde la clase derivada del formulario
        ''' </summary>
        ''' <param name="OptionKey"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub MenuOptions(OptionKey As String)

            ' The Temp folder goes under ExecutionPath when one is given, otherwise under the
            ' application base directory. Only the ICAG log files are written there, but the
            ' folder is created for every option, and CreateDirectory also creates missing parent
            ' folders.
            Dim _pathTemp As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp")

            If Not String.IsNullOrWhiteSpace(ExecutionPath) Then
                _pathTemp = Path.Combine(ExecutionPath, "Temp")
            End If

            If Not Directory.Exists(_pathTemp) Then
                Directory.CreateDirectory(_pathTemp)
            End If

            ' Project selection runs before the key is dispatched, so every step uses the chosen
            ' project's connection strings.
            VerifySelectProject(ParameterList)

            ' Find and Remove both act on the first entry containing "[ProjectId=", so only the
            ' entry just used for selection is removed. Any other parameters stay in place.
            If ParameterList IsNot Nothing AndAlso ParameterList.Count > 0 Then
                Dim _forRemoveParam As String = ParameterList.Find(Function(x) x.Contains("[ProjectId="))
                If Not String.IsNullOrEmpty(_forRemoveParam) Then ParameterList.Remove(_forRemoveParam)
            End If

            ' VerifyParameters upper-cases and trims the key, so "icaa" matches "ICAA". ICAA to
            ' ICAC import and ICAD to ICAF register and validate control records, one module per
            ' key.
            Select Case OptionKey

                Case "ICAA"
                    PerformOptionImportacion(CLS_Enumeradores.eModuleName.AUDITANET)
                Case "ICAB"
                    PerformOptionImportacion(CLS_Enumeradores.eModuleName.GUARDATA)
                Case "ICAC"
                    PerformOptionImportacion(CLS_Enumeradores.eModuleName.VALIDANET)

                Case "ICAD"
                    PerformOptionInsertAndValidateControlImportacion(CLS_Enumeradores.eModuleName.AUDITANET)
                Case "ICAE"
                    PerformOptionInsertAndValidateControlImportacion(CLS_Enumeradores.eModuleName.GUARDATA)
                Case "ICAF"
                    PerformOptionInsertAndValidateControlImportacion(CLS_Enumeradores.eModuleName.VALIDANET)

                ' Control records for all three modules are registered before any import. Each
                ' step has its own Try, so one exception does not stop the rest, and its message
                ' is appended to that module's log file in the Temp folder. A failed step leaves
                ' Response at FALLO; the steps after it do not turn it back to OK.
                Case "ICAG"
                    Try
                        PerformOptionInsertAndValidateControlImportacion(CLS_Enumeradores.eModuleName.AUDITANET)
                    Catch ex As Exception
                        ' The log file name uses the enum member name, for example
                        ' Temp\BitacoraAUDITANET.txt. AppendAllLines creates the file if it is
                        ' absent and adds one line per failure.
                        File.AppendAllLines(_pathTemp & $"\Bitacora{CLS_Enumeradores.eModuleName.AUDITANET.ToString()}.txt", {ex.Message})
                    End Try
                    Try
                        PerformOptionInsertAndValidateControlImportacion(CLS_Enumeradores.eModuleName.GUARDATA)
                    Catch ex As Exception
                        File.AppendAllLines(_pathTemp & $"\Bitacora{CLS_Enumeradores.eModuleName.GUARDATA.ToString()}.txt", {ex.Message})
                    End Try
                    Try
                        PerformOptionInsertAndValidateControlImportacion(CLS_Enumeradores.eModuleName.VALIDANET)
                    Catch ex As Exception
                        File.AppendAllLines(_pathTemp & $"\Bitacora{CLS_Enumeradores.eModuleName.VALIDANET.ToString()}.txt", {ex.Message})
                    End Try
                    ' The imports run after all three control registrations, whether or not those
                    ' registrations succeeded.
                    Try
                        PerformOptionImportacion(CLS_Enumeradores.eModuleName.AUDITANET)
                    Catch ex As Exception
                        File.AppendAllLines(_pathTemp & $"\Bitacora{CLS_Enumeradores.eModuleName.AUDITANET.ToString()}.txt", {ex.Message})
                    End Try
                    Try
                        PerformOptionImportacion(CLS_Enumeradores.eModuleName.GUARDATA)
                    Catch ex As Exception
                        File.AppendAllLines(_pathTemp & $"\Bitacora{CLS_Enumeradores.eModuleName.GUARDATA.ToString()}.txt", {ex.Message})
                    End Try
                    Try
                        PerformOptionImportacion(CLS_Enumeradores.eModuleName.VALIDANET)
                    Catch ex As Exception
                        File.AppendAllLines(_pathTemp & $"\Bitacora{CLS_Enumeradores.eModuleName.VALIDANET.ToString()}.txt", {ex.Message})
                    End Try

                ' An unknown key ends as a failed Response carrying this message.
                Case Else
                    Throw New Exception($"No se encontró la opción [{OptionKey}].")
            End Select


        End Sub

        ''' <summary>
        ''' A failure sets "FALLO" and is thrown on: ExecuteOption reports its message, ICAG logs it.
        ''' Success does not replace the FALLO of an earlier ICAG step.
        ''' </summary>
        Private Sub PerformOptionImportacion(Modulo As CLS_Enumeradores.eModuleName)

            Try

                ' The import class receives ExecutionPath. A new instance on each call means no
                ' state carries over between modules.
                Dim _ImportacionBAL As New CLS_ImportacionCartaPorte_BAL With {.ExecutionPath = Me.ExecutionPath}
                _ImportacionBAL.ImportXML(Modulo)
                If Response.Description <> "FALLO" Then
                    Response.OK = True
                    Response.Description = "OK"
                End If

            Catch ex As Exception
                Response.OK = False
                Response.Description = "FALLO"
                ' A bare Throw rethrows the same exception with its original stack trace.
                Throw
            End Try


        End Sub
        ''' <summary>
        ''' Same reporting as PerformOptionImportacion.
        ''' </summary>
        Private Sub PerformOptionInsertAndValidateControlImportacion(Modulo As CLS_Enumeradores.eModuleName)

            Try

                ' Unlike the import class, this one is given no ExecutionPath.
                Dim _ControlImportacionBAL As New CLS_ControlImportacion_BAL
                _ControlImportacionBAL.InsertAndValidateControlImportacion(Modulo)
                If Response.Description <> "FALLO" Then
                    Response.OK = True
                    Response.Description = "OK"
                End If

            Catch ex As Exception
                Response.OK = False
                Response.Description = "FALLO"
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Se hace la seleccion del project desde el segundo parametro
        ''' </summary>
        ''' <param name="paramList"></param>
        ''' <remarks></remarks>
        Private Sub VerifySelectProject(paramList As List(Of String))

            ' Does nothing when no entry contains "[ProjectId=" (the match is case-sensitive). In
            ' that case CONFIG keeps what LoadConfig read.
            If paramList IsNot Nothing And paramList.Count > 0 Then

                Dim _selectProjectParam As String = paramList.Find(Function(x) x.Contains("[ProjectId="))

                If Not String.IsNullOrEmpty(_selectProjectParam) Then

                    ' Takes the first run of digits anywhere in the entry, so "[ProjectId=42]"
                    ' gives "42". If there are no digits, Value is empty and Convert.ToInt32
                    ' throws, as it also does for numbers beyond the Int32 range. Either case ends
                    ' as a failed Response.
                    Dim _valueParam As String = System.Text.RegularExpressions.Regex.Match(_selectProjectParam, "\d+").Value
                    Dim _projectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

                    ' Seleccion del projects
                    _projectInfo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(Convert.ToInt32(_valueParam))

                    ' Falls back to the web service when the local lookup returns Nothing. The
                    ' SOAP header credentials are encrypted with CLS_Encryption before they are
                    ' set, and Using disposes the service proxy.
                    If _projectInfo Is Nothing Then

                        Using nService As New LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service()

                            nService.AuthSoapHdValue = New LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd()
                            nService.AuthSoapHdValue.UserName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt("usuario.servicio")
                            nService.AuthSoapHdValue.Password = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt("<PASSWORD>")

                            Dim _projectWebInfo As LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo
                            _projectWebInfo = nService.GetProject(Convert.ToInt32(_valueParam))

                            ' Unattended: ExecuteOption answers the message as a failed Response.
                            If _projectWebInfo Is Nothing Then
                                Throw New Exception($"No fue posible encontrar al proyecto [{_valueParam}] especificado en el Projects.sys")
                            End If


                            ' The web fields are copied one by one. IdSerial 0 and an empty
                            ' LicenseSerial mean that, for projects found this way,
                            ' CONFIG.LicenseCode becomes "0" and CONFIG.LicenseSerial becomes
                            ' empty.
                            _projectInfo = New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {.EstuderDatabase = _projectWebInfo.EstuderDatabsase,
                               .PasswordDatabase = _projectWebInfo.PasswordDatabase,
                               .EbookDatabase = _projectWebInfo.EbookDatabase,
                               .PasswordPassword = _projectWebInfo.PasswordPassword,
                               .ConfigurationName = _projectWebInfo.ConfigurationName,
                               .PasswordServer = _projectWebInfo.PasswordServer,
                               .PasswordUser = _projectWebInfo.PasswordUser,
                               .IdSerial = 0,
                               .Id = _projectWebInfo.Id,
                               .LicenseObjectId = _projectWebInfo.LicenseObjectId,
                               .LicenseSerial = String.Empty}
                        End Using

                    End If

                    '*** Configuration
                    CONFIG.DbEstuder = _projectInfo.EstuderDatabase
                    ' Each project value overwrites the matching CONFIG field that LoadConfig
                    ' read.
                    CONFIG.DbPass = _projectInfo.PasswordDatabase
                    CONFIG.DbSystem = _projectInfo.EbookDatabase
                    CONFIG.Password = _projectInfo.PasswordPassword
                    CONFIG.ProjectName = _projectInfo.ConfigurationName
                    CONFIG.Server = _projectInfo.PasswordServer
                    CONFIG.Username = _projectInfo.PasswordUser

                    ' The numeric ids are stored in CONFIG as text.
                    CONFIG.LicenseCode = _projectInfo.IdSerial.ToString()
                    CONFIG.ProjectCode = _projectInfo.Id.ToString()
                    CONFIG.LicenseObjectId = _projectInfo.LicenseObjectId
                    CONFIG.LicenseSerial = _projectInfo.LicenseSerial

                    ' A non-empty Username selects SQL authentication, for example
                    ' "server=S;uid=U;pwd=P;database=D". An empty Username selects integrated
                    ' security with the same server and each database. Every value is trimmed
                    ' first.
                    If Not String.IsNullOrEmpty(CONFIG.Username) Then
                        CONFIG.SystemConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim())
                        CONFIG.PassConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim())
                        CONFIG.EstuderConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim())
                    Else
                        CONFIG.SystemConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim())
                        CONFIG.PassConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim())
                        CONFIG.EstuderConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim())
                    End If

                    '*** Connection Strings
                    CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
                    ' This uses the same mapping as LoadConfig: Estuder to SIST, Pass to PASS,
                    ' System to BOOK.
                    CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                    CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

                    '	*** Clave del sistema
                    CONFIG.CLAVE_SISTEMA = My.Resources.ProgramName

                    ' The check runs only after every CONFIG value has been replaced. If it fails,
                    ' ExecuteOption answers the message as a failed Response.
                    If Not SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString) Then
                        Throw New Exception("No fue posible contectarse al proyecto especificado: " & _valueParam)
                    End If

                End If

            End If

        End Sub

    End Class

End Namespace
