' Runs one menu option, chosen by a short key, for three source modules (AUDITANET, GUARDATA,
' VALIDANET). The options check table structure, insert and validate control records, import XML,
' print or export one comprobante by UUID as a report, PDF or XML file, and open browsing and
' company-data forms. PerformOption first turns an optional "[ProjectId=n]" parameter into the
' shared CONFIG connection settings and removes it from ParameterList. Every later step reads
' those settings, and the UUID is expected at ParameterList(0). Most failures reach the single
' message box in PerformOption, while the batch keys also append failures to per-module Bitacora
' text files under a Temp folder.
Imports LORVAVEX.MINETRA.WinForms.Common
Imports ImportacionCartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.IO
Imports System.Text.RegularExpressions
Imports ImportacionCartaPorteCore.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports ImportacionCartaPorteCore.General.CLS_Enumeradores
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports CrystalDecisions.CrystalReports.Engine
Imports LORVAVEX.MINETRA.WinForms
Imports System.IO.Pipes
Imports System.Xml
Imports ImportacionCartaPorte.Classes

Namespace Classes

	''' <summary>
	''' OptionKeys, ParameterList and ParentForm are not declared in this class; they are used here
	''' as inherited state.
	''' </summary>
	Public Class CLS_MenuOption
		Inherits BaseMenuOptions

		Public ExistParam As Boolean = False
		Dim namedPipeClientStream As NamedPipeClientStream
		Private Const Server As String = "ConnectionServer"

		Sub New(ByVal MenuOptionKeys As String)
			' The option key is handed straight to the base class, and PerformOption later reads
			' it back through OptionKeys.
			MyBase.New(MenuOptionKeys)



		End Sub

		Public Overrides Sub PerformOption()
			Try


				' The Temp folder under the application base directory holds the Bitacora log
				' files that the batch keys append to, so it is created before any option runs.
				Dim LogPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp")
				If Directory.Exists(LogPath) = False Then
					Directory.CreateDirectory(LogPath)
				End If

				' This must run before the Select: it fills CONFIG, including
				' SystemConnectionString, which the import, comprobante and report calls below
				' read.
				VerifySelectProject(ParameterList)

				If ParameterList IsNot Nothing AndAlso ParameterList.Count > 0 Then
					' Find returns only the first entry containing "[ProjectId=", and Remove drops
					' only that one. For {"[ProjectId=12]", uuid} the list becomes {uuid}, so the
					' viewer and export options find the UUID at index 0.
					Dim ProjectInfo As String = ParameterList.Find(Function(x) x.Contains("[ProjectId="))

					If ProjectInfo IsNot Nothing AndAlso String.IsNullOrEmpty(ProjectInfo) = False Then
						ParameterList.Remove(ProjectInfo)
					End If
				End If


				' Trim and ToUpper make the match tolerant of case and padding, so " icah "
				' selects the same branch as "ICAH".
				Select Case OptionKeys.Trim().ToUpper
					Case "CHK"
						ExecuteImportacionCartaPorteCHK()
					Case "CHKA"
						ExecuteAuditaNetCHK()
					Case "CHKG"
						ExecuteGuardataCHK()
					Case "CHKV"
						ExecuteValidaNetCHK()
					Case "ICAA"
						PerformOptionImportacion(eModuleName.AUDITANET)
					Case "ICAB"
						PerformOptionImportacion(eModuleName.GUARDATA)
					Case "ICAC"
						PerformOptionImportacion(eModuleName.VALIDANET)
					Case "ICAD"
						PerformOptionInsertAndValidateControlImportacion(eModuleName.AUDITANET)
					Case "ICAE"
						PerformOptionInsertAndValidateControlImportacion(eModuleName.GUARDATA)
					Case "ICAF"
						PerformOptionInsertAndValidateControlImportacion(eModuleName.VALIDANET)
					' Runs control insert/validate for all three sources, then import for all
					' three. Each step has its own Try, so one failure does not stop the rest. A
					' failure only appends its message as one line to its module's log file, and
					' AppendAllLines creates the file if it is absent.
					Case "ICAG"
						Try
							PerformOptionInsertAndValidateControlImportacion(eModuleName.AUDITANET)
						Catch ex As Exception
							File.AppendAllLines(LogPath + String.Format("\Bitacora{0}.txt", eModuleName.AUDITANET.ToString()), New String() {ex.Message})
						End Try

						Try
							PerformOptionInsertAndValidateControlImportacion(eModuleName.GUARDATA)
						Catch ex As Exception
							File.AppendAllLines(LogPath + String.Format("\Bitacora{0}.txt", eModuleName.GUARDATA.ToString()), New String() {ex.Message})
						End Try

						Try
							PerformOptionInsertAndValidateControlImportacion(eModuleName.VALIDANET)
						Catch ex As Exception
							File.AppendAllLines(LogPath + String.Format("\Bitacora{0}.txt", eModuleName.VALIDANET.ToString()), New String() {ex.Message})
						End Try


						Try
							PerformOptionImportacion(eModuleName.AUDITANET)
						Catch ex As Exception
							File.AppendAllLines(LogPath + String.Format("\Bitacora{0}.txt", eModuleName.AUDITANET.ToString()), New String() {ex.Message})
						End Try

						Try
							PerformOptionImportacion(eModuleName.GUARDATA)
						Catch ex As Exception
							File.AppendAllLines(LogPath + String.Format("\Bitacora{0}.txt", eModuleName.GUARDATA.ToString()), New String() {ex.Message})
						End Try

						Try
							PerformOptionImportacion(eModuleName.VALIDANET)
						Catch ex As Exception
							File.AppendAllLines(LogPath + String.Format("\Bitacora{0}.txt", eModuleName.VALIDANET.ToString()), New String() {ex.Message})
						End Try
					Case "ICAH"
						VerPrintFormat(eModuleName.AUDITANET, ParameterList)
					Case "ICAI"
						VerPrintFormat(eModuleName.GUARDATA, ParameterList)
					Case "ICAJ"
						VerPrintFormat(eModuleName.VALIDANET, ParameterList)
					Case "ICAK"
						' A freshly built form has no MdiParent unless its own constructor sets
						' one, so these options normally open modally through ShowDialog.
						Dim frm As New xICC130010
						If frm.MdiParent IsNot Nothing Then
							frm.Show()
						Else
							frm.ShowDialog()
						End If
					Case "ICAL"
						Dim frm As New ImportCartaPorteForm
						If frm.MdiParent IsNot Nothing Then
							frm.Show()
						Else
							frm.ShowDialog()
						End If
					Case "ICAM"
						VerXML(eModuleName.AUDITANET, ParameterList)
					Case "ICAN"
						DescargarPDF(eModuleName.AUDITANET, ParameterList)
					Case "ICAO"
						DescargarXML(eModuleName.AUDITANET, ParameterList)
					' Same two steps for SAT only. A step that threw is logged, and the last failure
					' is then shown in place of the closing message.
					Case "ICAP"
						Dim Fallo As Exception = Nothing
						Try
							PerformOptionInsertAndValidateControlImportacion(eModuleName.AUDITANET)
						Catch ex As Exception
							File.AppendAllLines(LogPath + String.Format("\Bitacora{0}.txt", eModuleName.AUDITANET.ToString()), New String() {ex.Message})
							Fallo = ex
						End Try
						Try
							PerformOptionImportacion(eModuleName.AUDITANET)
						Catch ex As Exception
							File.AppendAllLines(LogPath + String.Format("\Bitacora{0}.txt", eModuleName.AUDITANET.ToString()), New String() {ex.Message})
							Fallo = ex
						End Try
						' Rethrowing sends the last failure to the outer Catch, which shows it
						' with its stack trace. The success message appears only when neither step
						' threw.
						If Fallo IsNot Nothing Then Throw Fallo
						MessageBox.Show("Proceso finalizado correctamente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)

					Case "ICAQ"
						PerformFormDatosEmpresa(Nothing)

					Case "ICAR"
						VerXML(eModuleName.GUARDATA, ParameterList)
					Case "ICAS"
						DescargarPDF(eModuleName.GUARDATA, ParameterList)
					Case "ICAT"
						DescargarXML(eModuleName.GUARDATA, ParameterList)
					Case "ICAV"
						VerXML(eModuleName.VALIDANET, ParameterList)
					Case "ICAX"
						DescargarPDF(eModuleName.VALIDANET, ParameterList)
					Case "ICAY"
						DescargarXML(eModuleName.VALIDANET, ParameterList)
					Case Else
						MessageBox.Show("ImportacionCartaPorte.EXE Opción seleccionada no existe.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End Select
			Catch ex As Exception
				' Exceptions from the CHK methods arrive here re-wrapped, so this stack trace
				' starts at the rethrow inside those methods, not at the original failure.
				MessageBox.Show("CheckAndPerformAppParams :" + ex.Message + vbCrLf + ex.StackTrace)

			End Try

		End Sub


		Private Sub ExecuteGuardataCHK()
			' Kept outside the Try so the Finally can dispose it. It stays Nothing when the user
			' answers No, and the Finally then skips disposal.
			Dim progress As xFrmProgress = Nothing
			Try
				If MessageBox.Show("Con este proceso verificará la estructura de " & _
							   "las tablas que usa el Módulo de Importacion Guardata. El proceso " & _
							   "puede tardar un par de minutos. ¿Confirma que desea " & _
							   "ejecutar el proceso de verificación de tablas?", "Pregunta", _
							   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
					Dim AssemblyStructureBAL As New CLS_Guardata()
					' The progress form is bound to the BAL's ProgressTable, so it can show the
					' structure check advancing while ExecuteAssemblyBookStructure runs.
					progress = New xFrmProgress(AssemblyStructureBAL.ProgressTable)
					progress.Show()
					Dim Resultado As Integer = AssemblyStructureBAL.ExecuteAssemblyBookStructure()
					' The bar is forced to 100 and held for half a second so the user sees it
					' complete before the Finally disposes the form.
					progress.ProgressBarControl1.EditValue = 100
					System.Threading.Thread.Sleep(500)

					' Only a positive result brings up the completion message; a result of 0 or
					' less ends silently.
					If (Resultado > 0) Then
						MessageBox.Show("Proceso terminado.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
					End If

				End If


			Catch ex As Exception
				' Only the message is carried into the new exception, so the original exception
				' type and inner stack are not passed to PerformOption's handler.
				Throw New Exception(ex.Message)
			Finally
				If progress IsNot Nothing Then progress.Dispose()
			End Try

		End Sub

		''' <summary>
		''' Same confirm, progress and check sequence as ExecuteGuardataCHK, run against
		''' CLS_AuditaNet tables.
		''' </summary>
		Private Sub ExecuteAuditaNetCHK()
			Dim progress As xFrmProgress = Nothing
			Try
				If MessageBox.Show("Con este proceso verificará la estructura de " & _
							   "las tablas que usa el Módulo de Importacion AuditaNet. El proceso " & _
							   "puede tardar un par de minutos. ¿Confirma que desea " & _
							   "ejecutar el proceso de verificación de tablas?", "Pregunta", _
							   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
					Dim AssemblyStructureBAL As New CLS_AuditaNet()
					progress = New xFrmProgress(AssemblyStructureBAL.ProgressTable)
					progress.Show()
					Dim Resultado As Integer = AssemblyStructureBAL.ExecuteAssemblyBookStructure()
					progress.ProgressBarControl1.EditValue = 100
					System.Threading.Thread.Sleep(500)

					If (Resultado > 0) Then
						MessageBox.Show("Proceso terminado.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
					End If

				End If


			Catch ex As Exception
				Throw New Exception(ex.Message)
			Finally
				If progress IsNot Nothing Then progress.Dispose()
			End Try

		End Sub


		''' <summary>
		''' Same confirm, progress and check sequence as ExecuteGuardataCHK, run against
		''' CLS_ValidaNet tables.
		''' </summary>
		Private Sub ExecuteValidaNetCHK()
			Dim progress As xFrmProgress = Nothing
			Try
				If MessageBox.Show("Con este proceso verificará la estructura de " & _
							   "las tablas que usa el Módulo de Importacion ValidaNet. El proceso " & _
							   "puede tardar un par de minutos. ¿Confirma que desea " & _
							   "ejecutar el proceso de verificación de tablas?", "Pregunta", _
							   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
					Dim AssemblyStructureBAL As New CLS_ValidaNet()
					progress = New xFrmProgress(AssemblyStructureBAL.ProgressTable)
					progress.Show()
					Dim Resultado As Integer = AssemblyStructureBAL.ExecuteAssemblyBookStructure()
					progress.ProgressBarControl1.EditValue = 100
					System.Threading.Thread.Sleep(500)

					If (Resultado > 0) Then
						MessageBox.Show("Proceso terminado.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
					End If

				End If


			Catch ex As Exception
				Throw New Exception(ex.Message)
			Finally
				If progress IsNot Nothing Then progress.Dispose()
			End Try

		End Sub

		''' <summary>
		''' Checks the tables of the import module itself through CLS_CHK_BAL. After a positive
		''' result it also requires ImpCartaPorte to be set.
		''' </summary>
		Private Sub ExecuteImportacionCartaPorteCHK()
			Dim progress As xFrmProgress = Nothing
			Try
				If MessageBox.Show("Con este proceso verificará la estructura de " & _
							   "las tablas que usa el Módulo de Importacion CartaPorte. El proceso " & _
							   "puede tardar un par de minutos. ¿Confirma que desea " & _
							   "ejecutar el proceso de verificación de tablas?", "Pregunta", _
							   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
					Dim AssemblyStructureBAL As New CLS_CHK_BAL()
					progress = New xFrmProgress(AssemblyStructureBAL.ProgressTable)
					progress.Show()
					Dim Resultado As Integer = AssemblyStructureBAL.ExecuteAssemblyBookStructure()
					progress.ProgressBarControl1.EditValue = 100
					System.Threading.Thread.Sleep(500)

					If (Resultado > 0) Then

						' When ImpCartaPorte is False, the user is told to install one of the
						' three source products, and the completion message is skipped. The Return
						' still passes through the Finally, so the progress form is disposed.
						If AssemblyStructureBAL.ImpCartaPorte = False Then
							MessageBox.Show("Es necesario Instalar uno de los siguientes productos (AuditaNet,Guardata,ValidaNet).", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
							Return

						End If

						MessageBox.Show("Proceso terminado.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

					End If

				End If


			Catch ex As Exception
				Throw New Exception(ex.Message)
			Finally
				If progress IsNot Nothing Then progress.Dispose()
			End Try

		End Sub


		Private Sub PerformOptionImportacion(ByVal Modulo As eModuleName)
			' A new BAL is built on each call and pointed at CONFIG.SystemConnectionString, which
			' is set by VerifySelectProject when a project id was given.
			Dim ImportacionCartaPorte_BAL = New CLS_ImportacionCartaPorte_BAL

			ImportacionCartaPorte_BAL.ConnectionString = CONFIG.SystemConnectionString

			ImportacionCartaPorte_BAL.ImportXML(Modulo)
		End Sub

		Private Sub PerformOptionInsertAndValidateControlImportacion(ByVal Modulo As eModuleName)

			' Unlike PerformOptionImportacion, no connection string is set here, so the BAL relies
			' on whatever default it reads itself.
			Dim ControlImportacion_BAL = New CLS_ControlImportacion_BAL

			ControlImportacion_BAL.InsertAndValidateControlImportacion(Modulo)

		End Sub

		Private Sub VerifySelectProject(paramList As List(Of String))
			If paramList IsNot Nothing AndAlso paramList.Count > 0 Then
				Dim ProjectInfo As String = paramList.Find(Function(x) x.Contains("[ProjectId="))

				If Not String.IsNullOrEmpty(ProjectInfo) Then
					' The first run of digits is taken, so "[ProjectId=12]" gives "12". With no
					' digits, Value is "" and Convert.ToInt32 below throws a FormatException,
					' which reaches PerformOption's handler.
					Dim ProjectId As String = Regex.Match(ProjectInfo, "\d+").Value
					Dim ProjectBAL = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

					' The local project list is tried first; only when it has no entry for this id
					' is the license web service queried.
					Dim Project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectBAL.GetProjectFromSys(Convert.ToInt32(ProjectId))

					If Project Is Nothing Then

						Using MinetraLicenceService As New LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service
							' The service call needs a SOAP header carrying encrypted user name
							' and password before GetProject is invoked.
							MinetraLicenceService.AuthSoapHdValue = New LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd
							MinetraLicenceService.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt("<LICENSE_SERVICE_USER>")
							MinetraLicenceService.AuthSoapHdValue.Password = CLS_Encryption.Encrypt("<LICENSE_SERVICE_PASSWORD>")

							Dim tmp = MinetraLicenceService.GetProject(Convert.ToInt32(ProjectId))

							If tmp Is Nothing Then

								MessageBox.Show(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId))
								' Environment.Exit ends the whole process, so no option runs for
								' an unknown project.
								Environment.Exit(0)
							Else
								Project = New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

								Project.EstuderDatabase = tmp.EstuderDatabsase
								Project.PasswordDatabase = tmp.PasswordDatabase
								Project.EbookDatabase = tmp.EbookDatabase
								Project.PasswordPassword = tmp.PasswordPassword

								Project.ConfigurationName = tmp.ConfigurationName
								Project.PasswordServer = tmp.PasswordServer
								Project.PasswordUser = tmp.PasswordUser
								' A project rebuilt from the service gets IdSerial 0 and an empty
								' LicenseSerial, so CONFIG.LicenseCode becomes "0" for it.
								Project.IdSerial = 0
								Project.Id = tmp.Id
								Project.LicenseObjectId = tmp.LicenseObjectId
								Project.LicenseSerial = String.Empty

							End If
						End Using
					End If

					CONFIG.DbEstuder = Project.EstuderDatabase
					CONFIG.DbPass = Project.PasswordDatabase
					CONFIG.DbSystem = Project.EbookDatabase
					CONFIG.Password = Project.PasswordPassword
					CONFIG.ProjectName = Project.ConfigurationName
					CONFIG.Server = Project.PasswordServer
					CONFIG.Username = Project.PasswordUser
					CONFIG.LicenseCode = Project.IdSerial.ToString()
					CONFIG.ProjectCode = Project.Id.ToString()
					CONFIG.LicenseObjectId = Project.LicenseObjectId
					CONFIG.LicenseSerial = Project.LicenseSerial

					' A non-empty user name selects SQL authentication with uid/pwd. An empty one
					' builds Integrated Security strings instead, using only the server and
					' catalog. Each string is built the same way for the system, pass and Estuder
					' databases.
					If Not String.IsNullOrEmpty(CONFIG.Username) Then
						CONFIG.SystemConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString.Trim, CONFIG.Username.ToString.Trim, CONFIG.Password.ToString.Trim, CONFIG.DbSystem.ToString.Trim)
						CONFIG.PassConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString.Trim, CONFIG.Username.ToString.Trim, CONFIG.Password.ToString.Trim, CONFIG.DbPass.ToString.Trim)
						CONFIG.EstuderConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString.Trim, CONFIG.Username.ToString.Trim, CONFIG.Password.ToString.Trim, CONFIG.DbEstuder.ToString.Trim)
					Else
						CONFIG.SystemConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString.Trim, CONFIG.Server.ToString.Trim)
						CONFIG.PassConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString.Trim, CONFIG.Server.ToString.Trim)
						CONFIG.EstuderConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString.Trim, CONFIG.Server.ToString.Trim)
					End If

					' The legacy CONN_STRING_* fields mirror the new ones: SIST takes the Estuder
					' string and BOOK takes the system string.
					CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
					CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
					CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

					CONFIG.CLAVE_SISTEMA = My.Resources.ProgramName
					' Only the system connection is tested. If it fails, the process exits before
					' any option runs.
					If VerifyDatabaseConnection(CONFIG.SystemConnectionString) = False Then
						MessageBox.Show(String.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId))
						Environment.Exit(0)
					End If
				End If
			End If
		End Sub

		Private Sub VerPrintFormat(ByVal Modulo As eModuleName, ParameterList As List(Of String))
			If ParameterList.Count > 0 Then
				Dim UUID As String = ParameterList(0)
				' The UUID must be exactly 36 characters, the 32 hex digits plus 4 hyphens of the
				' usual text form. Any other length stops with a message before the database is
				' touched.
				If UUID.Length < 36 Or UUID.Length > 36 Then
					MessageBox.Show(String.Format("El UUID: {0} No Contiene 36 carateres.", UUID))
					Return
				End If
				Dim ComprobanteBAL As New CLS_Comprobante_BAL
				ComprobanteBAL.ConnectionString = CONFIG.SystemConnectionString
				' Comprobante and report name are both picked by module, so each of the three
				' sources prints with its own report definition.
				Dim Comprobante As CLS_Comprobante_Info = ComprobanteBAL.GetComprobante(UUID, Modulo)
				Dim ReportBAL As CLS_ReportBAL = New CLS_ReportBAL()
				Dim ReportInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = Nothing
				Select Case Modulo
					Case eModuleName.AUDITANET
						ReportInfo = ReportBAL.GetReport("ImportacionCartaPorteSAT")
					Case eModuleName.GUARDATA
						ReportInfo = ReportBAL.GetReport("ImportacionCartaPorteGDT")
					Case eModuleName.VALIDANET
						ReportInfo = ReportBAL.GetReport("ImportacionCartaPorteVAL")
				End Select

				' A module without a report entry raises an exception, which PerformOption shows
				' in its message box.
				If ReportInfo Is Nothing Then
					Throw New Exception("No se encontró el Reporte.")
				End If

				Dim Parameters As New ArrayList()
				' The report receives a single positional parameter, the comprobante ID as text.
				Parameters.Add(Comprobante.ID.ToString())
				Dim QR As New CLS_QRCodeBAL

				' The QR code is built only when the comprobante carries a non-blank SelloCFDI, under the book id the module's USP_GetQRCode reads (SAT 99, GDT 98, VAL 97).
				If Not IsNothing(Comprobante) Then
					If Not String.IsNullOrWhiteSpace(Comprobante.SelloCFDI) Then
						QR.BuildAndInsertQRCode(100 - Modulo, Comprobante.ID, Comprobante.Total, Comprobante.TipoDeCambio,
										  Comprobante.VersionCFDI, Comprobante.SelloCFDI, Comprobante.RFCReceptor, Comprobante.uuid, 2)
					End If
				End If

				Dim ReporteBAL As CLS_Report = New CLS_Report()

				' The QR row inserted above must exist while the report runs, so the report can
				' read it; it is deleted only afterwards.
				ReporteBAL.PerformReport(ReportInfo.Id, Parameters, 0)

				' Uses the same book id and comprobante ID as the insert, so the temporary QR row
				' for this comprobante is removed.
				QR.DeleteQRCode(100 - Modulo, Comprobante.ID)

			End If
		End Sub

		Private Sub VerXML(ByVal Modulo As eModuleName, ParameterList As List(Of String))
			If ParameterList.Count > 0 Then
				Dim UUID As String = ParameterList(0)
				If UUID.Length < 36 Or UUID.Length > 36 Then
					MessageBox.Show(String.Format("El UUID: {0} No Contiene 36 carateres.", UUID))
					Return
				End If

				Dim ComprobanteBAL As New CLS_Comprobante_BAL
				ComprobanteBAL.ConnectionString = CONFIG.SystemConnectionString
				' An empty or missing XML result stops with a message, so the viewer always
				' receives non-empty text.
				Dim XML As String = ComprobanteBAL.GetXMLComprobante(UUID, Modulo)
				If String.IsNullOrEmpty(XML) Then
					MessageBox.Show(String.Format("El UUID: {0} No tiene XML.", UUID))
					Return
				End If
				Using XmlViewer = New xICC120010(XML)
					' Shown modally over the menu's parent form and disposed by Using when closed.
					XmlViewer.ShowDialog(Me.ParentForm)
				End Using
			End If
		End Sub

		Private Sub DescargarPDF(ByVal Modulo As eModuleName, ParameterList As List(Of String))
			If ParameterList.Count > 0 Then
				Dim UUID As String = ParameterList(0)

				If UUID.Length < 36 Or UUID.Length > 36 Then
					MessageBox.Show(String.Format("El UUID: {0} No Contiene 36 carateres.", UUID))
					Return
				End If

				Dim filepath As String
				Dim sfd As SaveFileDialog = New SaveFileDialog()
				' Only the folder of the chosen path is used. The file is always named after the
				' UUID, so picking a file in folder D writes D\<UUID>.PDF.
				sfd.FileName = "Save Here"
				sfd.Filter = "(*.PDF)|*.PDF"

				If sfd.ShowDialog() = DialogResult.OK Then
					filepath = Path.Combine(Path.GetDirectoryName(sfd.FileName), String.Format("{0}.PDF", UUID))
					Dim ComprobanteBAL As New CLS_Comprobante_BAL
					ComprobanteBAL.ConnectionString = CONFIG.SystemConnectionString
					Dim Comprobante As CLS_Comprobante_Info = ComprobanteBAL.GetComprobante(UUID, Modulo)
					Dim ReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

					Dim ReportInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = Nothing
					Select Case Modulo
						Case eModuleName.AUDITANET
							ReportInfo = ReportBAL.GetReport("ImportacionCartaPorteSAT")
						Case eModuleName.GUARDATA
							ReportInfo = ReportBAL.GetReport("ImportacionCartaPorteGDT")
						Case eModuleName.VALIDANET
							ReportInfo = ReportBAL.GetReport("ImportacionCartaPorteVAL")
					End Select

					If ReportInfo Is Nothing Then
						Throw New Exception("No se encontró el Reporte.")
					End If

					' The .rpt file is located under an RPT folder beside the executable, by the
					' report's Id.
					Dim ReportPath As String = ReportBAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), ReportInfo.Id)

					Dim Parameters As Hashtable = New Hashtable()
					' Unlike VerPrintFormat, which passes a positional list, the loaded .rpt gets
					' its ID through the named parameter @IDMAESTRA.
					Parameters.Add("@IDMAESTRA", Comprobante.ID.ToString())
					Dim QR As New CLS_QRCodeBAL

					If Not IsNothing(Comprobante) Then
						If Not String.IsNullOrWhiteSpace(Comprobante.SelloCFDI) Then
							QR.BuildAndInsertQRCode(100 - Modulo, Comprobante.ID, Comprobante.Total, Comprobante.TipoDeCambio,
												Comprobante.VersionCFDI, Comprobante.SelloCFDI, Comprobante.RFCReceptor, Comprobante.uuid, 2)
						End If
					End If

					' Using disposes the Crystal ReportDocument right after the export. The QR row
					' is deleted only after this block completes.
					Using rpt As ReportDocument = CLS_Report.LoadRPT(ReportPath, Parameters)
						rpt.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, filepath)
					End Using

					QR.DeleteQRCode(100 - Modulo, Comprobante.ID)

					MessageBox.Show(String.Format("PDF exportado correctamente{0}{1}", vbNewLine, filepath), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

				End If
			End If
		End Sub

		Private Sub DescargarXML(ByVal Modulo As eModuleName, ParameterList As List(Of String))
			If ParameterList.Count > 0 Then
				Dim UUID As String = ParameterList(0)
				If UUID.Length < 36 Or UUID.Length > 36 Then
					MessageBox.Show(String.Format("El UUID: {0} No Contiene 36 carateres.", UUID))
					Return
				End If

				Dim ComprobanteBAL As New CLS_Comprobante_BAL
				ComprobanteBAL.ConnectionString = CONFIG.SystemConnectionString
				Dim XML As String = ComprobanteBAL.GetXMLComprobante(UUID, Modulo)
				If String.IsNullOrEmpty(XML) Then
					MessageBox.Show(String.Format("El UUID: {0} No tiene XML.", UUID))
					Return
				End If

				Dim DialogoGuardar As New SaveFileDialog
				Dim XMLD As XmlDocument = New XmlDocument()

				With DialogoGuardar
					.AddExtension = True
					.DefaultExt = "xml"
					.Filter = "(*.xml)|*.xml"
					.Title = "Seleccione la ruta donde guardará el archivo XML"
					' Here the suggested name is <UUID>.XML, and the name the user finally picks
					' is used as given.
					.FileName = String.Format("{0}.XML", UUID)
					If .ShowDialog = Windows.Forms.DialogResult.OK Then
						' LoadXml throws an XmlException on malformed text, so nothing is written
						' in that case.
						XMLD.LoadXml(XML)

						' The stored string is written as UTF-8. GetBytes does not add a
						' byte-order mark.
						CLS_FileAccess.WriteFile(.FileName, New System.Text.UTF8Encoding().GetBytes(XML))
						MessageBox.Show(String.Format("XML exportado correctamente{0}{1}", vbNewLine, .FileName), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
					End If
				End With
			End If
		End Sub

		''' <summary>
		''' Called from option ICAQ with Nothing, so the URLDOC command-line branch is skipped
		''' there. Errors are shown here and never reach PerformOption's handler.
		''' </summary>
		Private Sub PerformFormDatosEmpresa(e As ApplicationServices.StartupEventArgs)
			Dim DocumentNumber As Integer = 0
			Try
				Dim CompaniaBal As CLS_CompaniaBAL = New CLS_CompaniaBAL
				Dim CompaniaInfo As CLS_CompaniaInfo = CompaniaBal.GetCompaniaInfo()
				Dim BookBAL As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
				' The company-data book is found by its name. A BookId of 0 or less means it is
				' missing, and an error message replaces the form.
				Dim BookId As Integer = BookBAL.GetId("eFact_CompanyInfo")
				' With no company record, or an Id of 0, DocumentNumber stays 0 and the form opens without
				' a DocumentNumber.
				If CompaniaInfo IsNot Nothing AndAlso CompaniaInfo.Id > 0 Then
					DocumentNumber = CompaniaInfo.Id
				End If

				If BookId > 0 Then

					Using xForm As New xEBC110014
						With xForm
							.BookId = BookId
							If DocumentNumber > 0 Then
								.DocumentNumber = DocumentNumber
							End If

							If e IsNot Nothing Then
								' URLDOC is read from the startup command line only when startup
								' arguments were passed in.
								Dim UrlDoc As String = CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
								If Not String.IsNullOrEmpty(UrlDoc) Then
									.UrlDocumentation = UrlDoc
								End If
							End If

							.WindowState = FormWindowState.Normal
							' OnlyOneDocument is set before ShowDialog, so the form opens in
							' single-document mode for the company record.
							.OnlyOneDocument = True
							.ShowDialog()
						End With
					End Using

				Else
					MessageBox.Show("No se encuentra el book de datos de la empresa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
				End If
			Catch ex As Exception

				MessageBox.Show("PerformFormDatosEmpresa: " & ex.Message)


			End Try

		End Sub


	End Class

End Namespace
