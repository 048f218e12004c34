' Sets up the carta porte import module inside the book-structure framework. GetDefaultBookStruct
' lists the book structures the module needs. ExecuteAssemblyBookStructure opens connections and
' transactions, hands them to SqlHelper, runs the base structure work and then
' ExecuteAssemblyStructure, and commits, or rolls back on any exception. ExecuteAssemblyStructure
' checks, in order, the paging defaults, the report-backed subset with its buttons and grid
' layout, the stored procedures, and the printed-format report. Repeated runs skip stored
' procedures, buttons and layouts that already exist, while the subset and the CP_IMPORTSAT report
' are saved again on every run.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports CartaPorteCore.BusinessLayer
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports ImportacionCartaPorteCore.DataLayer


Namespace BusinessLayer
    ''' <summary>
    ''' Module descriptor that the framework calls through the CLS_AssemblyStructure overrides; its
    ''' verify steps all share the transaction that ExecuteAssemblyBookStructure assigns to
    ''' SqlHelper.
    ''' </summary>
    Public Class CLS_AuditaNet

#Region "ATRIBUTOS DE LA CLASE"


        Inherits CLS_AssemblyStructure

        ''' <summary>
        ''' Returned by GetAssemblyName and passed to every book-structure builder in
        ''' GetDefaultBookStruct.
        ''' </summary>
        Public Const m_AssemblyName As String = "AuditaNet"
        Private Const m_AssemblyDescription As String = ""
        Private Const m_DefaultAuditaNetExe As String = "AuditaNET.exe"

        ''' <summary>
        ''' Read from the global configuration when the instance is constructed; every
        ''' stored-procedure creation script in this class runs against it.
        ''' </summary>
        Private m_ConnectionString As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        ''' <summary>
        ''' Used as both the code and the title of the subset, and as the key
        ''' GetOrCreateDefaultSubset uses to find an existing subset.
        ''' </summary>
        Public Const DefaultSubsetCode As String = "Subset_ImpCartaPorteSAT"

        Public Overrides Function GetAssemblyName() As String
            Return m_AssemblyName
        End Function

        Public Overrides Function GetAssemblyDescription() As String
            Return m_AssemblyDescription
        End Function

        Public Overrides Function GetAssemblyIcon() As Image
        End Function

        Public Overrides Function GetAssemblyUrl() As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' Each entry comes from a new business object that builds its structure under this
        ''' module's name, 17 structures in all.
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            Return New List(Of CLS_BookStructure) From
                {
                    New CLS_CartaPorteOperadorSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPortePropietarioSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteArrendatarioSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteNotificadoSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteAutoTransporteFederalSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteTransporteMaritimoSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteTransporteAereoSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteTransporteFerroviarioSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteTransporteFerroviarioCarroSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaporteUbicacionSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteMercanciaSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_ComplementoCartaPorteSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_ControlImportacionSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_ControlPaginadoSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPortePedimentoSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_CartaPorteGuiaIdentificacionSAT_BAL().GetBookStructure(GetAssemblyName()),
                    New CLS_QRCodeBAL().GetBookStructure(GetAssemblyName())
                }
        End Function

        Public Overrides Function ExecuteAssemblyBookStructure() As Integer
            Dim transaccion As CLS_CHKConnections = New CLS_CHKConnections
            Try
                transaccion.StartConnectionsAndTransactions()
                ' Continues only if at least one property of the connection object is set after
                ' StartConnectionsAndTransactions; if all are Nothing, nothing runs and 1 is still
                ' returned.
                If Not transaccion.GetType.GetProperties().All(Function(p) p.GetValue(transaccion) Is Nothing) Then
                    'Inicializar la transaccion
                    SqlHelper.CHKConnections = transaccion
                    ' Base structure work runs first, then the module-specific checks, both under
                    ' the connections assigned to SqlHelper just above.
                    MyBase.ExecuteAssemblyBookStructure()
                    ExecuteAssemblyStructure()
                    transaccion.CloseWithCommit()
                End If
                ' Returns 1 whether or not the block above ran; failures surface only as
                ' exceptions.
                Return 1
            Catch ex As Exception
                ' Rolls back what this call's connections opened; the new exception carries the
                ' message alone.
                If transaccion IsNot Nothing Then transaccion.CloseWithRollBack()
                Throw New Exception(ex.Message)
            Finally
                ' Closes the wait form that ExecuteAssemblyStructure opens, on success and on
                ' failure alike.
                If SplashScreenManager.Default IsNot Nothing Then
                    If SplashScreenManager.Default.IsSplashFormVisible Then SplashScreenManager.Default.CloseWaitForm()
                End If
            End Try
        End Function
        Public Sub ExecuteAssemblyStructure()
            ' The last argument tells the splash manager not to throw if a wait form is already
            ' open; the check below shows it if it is still hidden.
            SplashScreenManager.ShowForm(New Form, GetType(LORVAVEX.MINETRA.CoreFoundation.WaitForm1), True, True, False)
            If SplashScreenManager.Default IsNot Nothing Then
                If Not SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.ShowWaitForm()
                End If
                SplashScreenManager.Default.SetWaitFormDescription("AuditaNet: Verificando estructuras...")
            End If
            ' Paging defaults come first; the subset step then creates the CP_IMPORTSAT report
            ' before the subset that uses it as its source.
            Dim bal As New CLS_ControlPaginado_BAL
            bal.VerifyDefaultPaginado()
            VerifySubConjuntos()
            VerifyStoreProcedure()
            VerifyReport()
        End Sub
        ''' <summary>
        ''' Four procedures come from the import-control business object, then the printed-format
        ''' procedures and the QR-code procedure.
        ''' </summary>
        Private Sub VerifyStoreProcedure()
            Dim cpBal As New CLS_ControlImportacionSAT_BAL
            cpBal.CreateSPValidAndInsert()
            cpBal.CreateSPGetXML()
            cpBal.CreateSPUpdateImportadoControlImportacion()
            cpBal.CreateSPGetFolAct()
            CreateSPRepImpresa()
            CreateSPGetQRCode()
        End Sub
        Private Sub VerifyReport()
            GetOrCreateReporteImportacionCartaPorte()
        End Sub


#End Region

#Region "MÉTODOS PUBLICOS DE LA CLASE"

        ''' <summary>
        ''' Each report procedure is looked up by name and created from its embedded script only
        ''' when missing, with &lt;SISTEMA&gt; replaced by SAT and &lt;BOOKNAME&gt; by the table the
        ''' script reads. A procedure that already exists is never altered, so a changed script
        ''' resource takes effect only once that procedure is gone.
        ''' </summary>
        Public Sub CreateSPRepImpresa()
            Try
                Dim bal As New CLS_MAESTRA
                ' Table name resolved at run time for the comprobante header book; only the
                ' gComprobantesEnc script uses it, while the other scripts get fixed table names.
                Dim bookComprobanteEnc As String = bal.GetHeaderTableName("gComprobanteSATENC")

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_Maestra") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_Maestra.Replace("<SISTEMA>", "SAT").Replace("<BOOKNAME>", "GMAESTRASAT"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_gComprobantesEnc") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_gComprobantesEnc.Replace("<SISTEMA>", "SAT").Replace("<BOOKNAME>", bookComprobanteEnc).Replace("<SAT>", "SAT"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_gComprobantesDet") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_gComprobantesDet.Replace("<SISTEMA>", "SAT").Replace("<BOOKNAME>", "GCOMPROBANTESATENC").Replace("<SAT>", "SAT"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_Ubicacion") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicacion.Replace("<SISTEMA>", "SAT").Replace("<BOOKNAME>", "CARTAPORTEUBICACIONSAT"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_Ubicaciones") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicaciones.Replace("<SISTEMA>", "SAT").Replace("<BOOKNAME>", "CARTAPORTEUBICACIONSAT"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_DATOS_MERCANCIAS_SAT") Then
                    ' Besides <BOOKNAME>, the pedimento and guía detail placeholders are replaced
                    ' by the same names without brackets, e.g. <CartaPortePedimentossatDET>
                    ' becomes CartaPortePedimentossatDET.
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_DATOS_MERCANCIAS.Replace("<SISTEMA>", "SAT").Replace("<BOOKNAME>", "CARTAPORTEMERCANCIASAT").Replace("<CartaPortePedimentossatDET>", "CartaPortePedimentossatDET").Replace("<CartaPorteGuiasIdentificacionsatDET>", "CartaPorteGuiasIdentificacionsatDET"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_AUTOTRANSPORTE") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTE.Replace("<SISTEMA>", "SAT").Replace("<BOOKNAME>", "CARTAPORTEAUTOTRANSPORTEFEDERALSAT").Replace("<BOOKNAMEDET>", "CARTAPORTEAUTOTRANSPORTEFEDERALSATDET"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_AUTOTRANSPORTEDET") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTEDET.Replace("<SISTEMA>", "SAT").Replace("<BOOKNAME>", "CARTAPORTEAUTOTRANSPORTEFEDERALSAT").Replace("<BOOKNAMEDET>", "CARTAPORTEAUTOTRANSPORTEFEDERALSATDET"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_TIPOSFIGURA") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_TIPOSFIGURA.Replace("<SISTEMA>", "SAT"), m_ConnectionString)
                End If

                If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_SAT_CartaPorte") Then
                    SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_CartaPorte.Replace("<SISTEMA>", "SAT"), m_ConnectionString)
                End If

            Catch ex As Exception
                ' Prefixes the method name to the message; the original exception is not attached.
                Throw New Exception($"CreateSPRepImpresa: {ex.Message}")
            End Try
        End Sub
        Public Sub CreateSPGetQRCode()
            Try
                Dim bal As New CLS_MAESTRA
                Dim bookGetQRCode As String = bal.GetHeaderTableName("eFact_QRCode")

                If Not SqlHelper.StoreProcedureExists("USP_GetQRCodeSAT") Then
                    ' The integer 99 is converted to the string "99" when passed to Replace; the
                    ' book name comes from the eFact_QRCode header table.
                    SqlHelper.ExecuteNonQuery(My.Resources.RPT_USP_GetQRCode.Replace("<satelite>", "SAT").Replace("<bookid>", 99).Replace("<BOOKNAME>", bookGetQRCode), m_ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception($"CreateSPGetXML: {ex.Message}")
            End Try
        End Sub

        Public Sub GetOrCreateReporteImportacionCartaPorte()
            Try
                Dim intReportId As Integer = 0
                Dim repName As String = "ImportacionCartaPorteSAT"
                Dim repBal As New CLS_ReportBAL()
                Dim repInfo As CLS_ReportInfo = repBal.GetReport(repName)

                Dim sqlText As String = "select 1"
                If repInfo Is Nothing OrElse repInfo.Id <= 0 Then
                    repInfo = New CLS_ReportInfo
                End If

                With repInfo
                    .Name = repName
                    .Description = "Representacion Impresa"
                    .ReportType = CLS_ReportInfo.eReportType.CRYSTAL_REPORT
                    .SQLStatement = sqlText
                End With

                Dim questions As New List(Of CLS_ReportQuestionInfo)
                Dim questionIds = New CLS_ReportQuestionInfo()
                questionIds.FilterName = "@gMaestraIds"
                questionIds.FilterPrompt = "Num_Doc"
                questionIds.FieldType = "TEXTO"
                questionIds.CompareOperator = "="
                questions.Add(questionIds)

                ' When ActualizarPorChk is false, nothing is saved and intReportId stays 0 unless
                ' the record already has an Id.
                If repInfo.ActualizarPorChk Then
                    intReportId = repBal.Save(repInfo, questions)
                End If

                ' An existing record's Id takes precedence over the value Save returned.
                If repInfo.Id > 0 Then
                    intReportId = repInfo.Id
                End If

                If repInfo.ActualizarPorChk Then
                    '---Subir el Reporte
                    Dim Rpt As Byte() = My.Resources.Rpt_ComplementoCartaPorteSATV1
                    Dim fileBal As New CLS_FileAttach
                    Dim fattachinfo = New CLS_FileAttachInfo With
                    {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = intReportId,
                        .AttachDate = Now,
                        .FileName = "Rpt_ComplementoCartaPorteSATV1.rpt",
                        .FileData = Rpt
                    }
                    fileBal.Save(fattachinfo)
                End If

            Catch ex As Exception
                Throw New Exception($"GetOrCreateReporteImportacionCartaPorte: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Builds the CP_IMPORTSAT report from the embedded SQL with year, month, RFC and cancelled
        ''' filters, and returns its id, which GetOrCreateDefaultSubset uses as the subset's source.
        ''' ActualizarPorChk is forced to True, so the report and its filters are saved on every
        ''' call.
        ''' </summary>
        Public Function GetOrCreateReporteCP_IMPORT() As Integer
            Try
                Dim intReportId As Integer = 0
                Dim repName As String = "CP_IMPORTSAT"
                Dim repBal As New CLS_ReportBAL()
                Dim repInfo As CLS_ReportInfo = repBal.GetReport(repName)

                Dim sqlText As String = My.Resources.CP_IMPORTSAT
                If repInfo Is Nothing OrElse repInfo.Id <= 0 Then
                    repInfo = New CLS_ReportInfo
                End If

                With repInfo
                    .Name = repName
                    .Description = "COMPROBANTES CON CARTAPORTE SAT"
                    .ReportType = CLS_ReportInfo.eReportType.CRYSTAL_REPORT
                    .SQLStatement = sqlText
                    .ActualizarPorChk = True
                End With

                Dim questions As New List(Of CLS_ReportQuestionInfo)

                Dim questionanio As New CLS_ReportQuestionInfo()
                questionanio.FilterName = "@ANIO"
                questionanio.FilterPrompt = "AÑO"
                questionanio.FieldType = "NUMERO"
                questionanio.CompareOperator = "="
                ' Year and month filters get their lookup help ids from the years and months help
                ' sources.
                questionanio.HelpId = CLS_AniosBAL.GetHelp_Anios()
                questions.Add(questionanio)

                Dim questionmes As New CLS_ReportQuestionInfo()
                questionmes.FilterName = "@MES"
                questionmes.FilterPrompt = "MES"
                questionmes.FieldType = "NUMERO"
                questionmes.CompareOperator = "="
                questionmes.HelpId = CLS_MesesBAL.GetHelp_Meses()
                questions.Add(questionmes)

                Dim questionRFC As New CLS_ReportQuestionInfo()
                questionRFC.FilterName = "@RFC"
                questionRFC.FilterPrompt = "RFC"
                questionRFC.FieldType = "TEXTO"
                questionRFC.CompareOperator = "="
                questions.Add(questionRFC)

                Dim questionc As New CLS_ReportQuestionInfo()
                questionc.FilterName = "@CANCELADOS"
                questionc.FilterPrompt = "CANCELADOS (SI/NO)"
                ' Unless the user changes it, the cancelled filter is sent as NO.
                questionc.DefaultValue = "NO"
                questionc.FieldType = "TEXTO"
                questionc.CompareOperator = "="
                questions.Add(questionc)


                If repInfo.ActualizarPorChk Then
                    intReportId = repBal.Save(repInfo, questions)
                End If

                ' For an existing report its own Id is returned; for a new one, the id Save
                ' returned.
                If repInfo.Id > 0 Then
                    intReportId = repInfo.Id
                End If

                repInfo = Nothing

                Return intReportId

            Catch ex As Exception
                Throw New Exception($"GetOrCreateReporteCP_IMPORT: {ex.Message}")
            End Try
        End Function

#End Region

#Region "METODOS PRIVADOS DE LA CLASE"

        Private Sub VerifySubConjuntos()
            GetOrCreateDefaultSubset()
        End Sub

        ''' <summary>
        ''' Loads the subset by DefaultSubsetCode, or starts a new one, and overwrites its settings:
        ''' a read-only grid with Excel and preview buttons, sourced from the CP_IMPORTSAT report.
        ''' It is saved on every call, and the returned id then keys the buttons and the layout, so
        ''' those steps must run after Save.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As Integer

            Dim subsBal As New CLS_SubSet
            Dim subsetConfig As CLS_SubsetInfo = subsBal.GetSubSetConfiguration(DefaultSubsetCode)
            If subsetConfig Is Nothing Then subsetConfig = New CLS_SubsetInfo
            subsetConfig.Code = DefaultSubsetCode
            subsetConfig.Title = DefaultSubsetCode
            subsetConfig.AllowEdit = False
            subsetConfig.AllowNew = False
            subsetConfig.AllowDelete = False
            subsetConfig.DisplayExcelButton = True
            subsetConfig.DisplayPreviewButton = True
            ' Creating or refreshing the report happens here, so the subset always points at the
            ' report id from this run.
            subsetConfig.SourceId = GetOrCreateReporteCP_IMPORT()
            subsetConfig.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report
            Dim intSubSetId = subsBal.Save(subsetConfig)

            CreateOptionProcesDefaultSubset(intSubSetId)

            Savelayout(intSubSetId)

            Return intSubSetId
        End Function

        ''' <summary>
        ''' Adds four process buttons to the subset, each matched by program, section, subset id and
        ''' prompt and created only when FindBy finds no match. Each launches
        ''' ImportacionCartaPorte.exe with the same parameter pattern and a different action code.
        ''' An icon is uploaded only when its temporary PNG was written.
        ''' </summary>
        Public Sub CreateOptionProcesDefaultSubset(ByVal SUBSETID As Integer)

            Dim bal As New CLS_Button
            Dim bin As CLS_ButtonInfo
            Dim bins As New List(Of CLS_ButtonInfo)
            Dim imageFilePath As String = ""
            Dim btnId As Integer = 0

            bin = New CLS_ButtonInfo
            bin.ProgramName = "Minetra"
            bin.ProgramSectionName = "Subconjunto"
            bin.IdConfiguracion = SUBSETID
            bin.Prompt = "Ver XML"
            ' The lookup uses only the four key fields set so far; the same object is then
            ' completed and saved if no match exists.
            bins = bal.FindBy(bin)
            If bins Is Nothing OrElse bins.Count <= 0 Then
                bin.Description = "Opcion para ver el XML del registro seleccionado."
                bin.ProcessType = CLS_ButtonInfo.eType.SystemBussinesProcess
                bin.MinetraOptionType = CType(0, CLS_OptionTypeInfo.eMinetraElement)
                bin.Enabled = True
                bin.ExeFullPath = "ImportacionCartaPorte.exe"
                bin.ExeParameters = "&USR &PASS ICAM &UUID"
                imageFilePath = GetResourceIcon_Path("BtnVerXML")
                If Not String.IsNullOrEmpty(imageFilePath) AndAlso IO.File.Exists(imageFilePath) Then
                    bin.IconPath = imageFilePath
                End If
                btnId = bal.Save(bin)
                ' IconPath is set only when the temporary PNG exists, so the upload uses the same
                ' path and the current user's initials.
                If bin.IconPath IsNot Nothing Then bal.UploadIconImageFile(btnId, imageFilePath, LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales)
            End If

            ' Same find-or-create pattern as above, for XML export.
            bin = New CLS_ButtonInfo
            bin.ProgramName = "Minetra"
            bin.ProgramSectionName = "Subconjunto"
            bin.IdConfiguracion = SUBSETID
            bin.Prompt = "Exportar XML"
            bins = bal.FindBy(bin)
            If bins Is Nothing OrElse bins.Count <= 0 Then
                bin.Description = "Opcion para exportar el XML del registro seleccionado."
                bin.ProcessType = CLS_ButtonInfo.eType.SystemBussinesProcess
                bin.MinetraOptionType = CType(0, CLS_OptionTypeInfo.eMinetraElement)
                bin.Enabled = True
                bin.ExeFullPath = "ImportacionCartaPorte.exe"
                bin.ExeParameters = "&USR &PASS ICAO &UUID"
                imageFilePath = GetResourceIcon_Path("BtnExpXML")
                If Not String.IsNullOrEmpty(imageFilePath) AndAlso IO.File.Exists(imageFilePath) Then
                    bin.IconPath = imageFilePath
                End If
                btnId = bal.Save(bin)
                If bin.IconPath IsNot Nothing Then bal.UploadIconImageFile(btnId, imageFilePath, LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales)
            End If

            ' Same pattern, for PDF export.
            bin = New CLS_ButtonInfo
            bin.ProgramName = "Minetra"
            bin.ProgramSectionName = "Subconjunto"
            bin.IdConfiguracion = SUBSETID
            bin.Prompt = "Exportar PDF"
            bins = bal.FindBy(bin)
            If bins Is Nothing OrElse bins.Count <= 0 Then
                bin.Description = "Opcion para exportar el PDF del registro seleccionado."
                bin.ProcessType = CLS_ButtonInfo.eType.SystemBussinesProcess
                bin.MinetraOptionType = CType(0, CLS_OptionTypeInfo.eMinetraElement)
                bin.Enabled = True
                bin.ExeFullPath = "ImportacionCartaPorte.exe"
                bin.ExeParameters = "&USR &PASS ICAN &UUID"
                imageFilePath = GetResourceIcon_Path("BtnExpPDF")
                If Not String.IsNullOrEmpty(imageFilePath) AndAlso IO.File.Exists(imageFilePath) Then
                    bin.IconPath = imageFilePath
                End If
                btnId = bal.Save(bin)
                If bin.IconPath IsNot Nothing Then bal.UploadIconImageFile(btnId, imageFilePath, LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales)
            End If

            ' Same pattern, for viewing the printed format.
            bin = New CLS_ButtonInfo
            bin.ProgramName = "Minetra"
            bin.ProgramSectionName = "Subconjunto"
            bin.IdConfiguracion = SUBSETID
            bin.Prompt = "Ver Formato"
            bins = bal.FindBy(bin)
            If bins Is Nothing OrElse bins.Count <= 0 Then
                bin.Description = "Opcion para ver Representacion Impresa del registro seleccionado."
                bin.ProcessType = CLS_ButtonInfo.eType.SystemBussinesProcess
                bin.MinetraOptionType = CType(0, CLS_OptionTypeInfo.eMinetraElement)
                bin.Enabled = True
                bin.ExeFullPath = "ImportacionCartaPorte.exe"
                bin.ExeParameters = "&USR &PASS ICAH &UUID"
                imageFilePath = GetResourceIcon_Path("BtnVerRPT")
                If Not String.IsNullOrEmpty(imageFilePath) AndAlso IO.File.Exists(imageFilePath) Then
                    bin.IconPath = imageFilePath
                End If
                btnId = bal.Save(bin)
                If bin.IconPath IsNot Nothing Then bal.UploadIconImageFile(btnId, imageFilePath, LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales)
            End If

        End Sub

        ''' <summary>
        ''' Stores the embedded grid layout as the default for the SUBSET form's SubsetGridView,
        ''' keyed by the subset id; an existing layout for that key is left untouched.
        ''' </summary>
        Private Sub Savelayout(ByVal SubSetId As Integer)
            Dim LayBal As New CLS_eControlLayout_BAL
            Dim layInfo As New CLS_eControlLayout_Info
            Dim gralBal As New CLS_FuncionesGenerales_BAL
            With layInfo
                .IsDefault = True
                .FormName = "SUBSET"
                .LayoutName = "SubsetGridView"
                .LayoutXml = My.Resources.LayoutSubset_CPImpCartaPorteSAT
                .ExtraKey = SubSetId
            End With

            If Not (gralBal.LayoutExists(layInfo.FormName, layInfo.LayoutName, layInfo.ExtraKey)) Then
                LayBal.SaveDefaultLayout(layInfo)
            End If
        End Sub

        ''' <summary>
        ''' Writes the embedded image for a button key to a PNG in ImpCPTmp and returns its path,
        ''' named as the key, an underscore, the yyyyMMddHHmmss time and .PNG. For an unknown key
        ''' nothing is written, but the path is still returned, so the caller's File.Exists check
        ''' fails and no icon is set.
        ''' </summary>
        Private Function GetResourceIcon_Path(ByVal btn As String) As String
            Try
                ' Relative to the process working directory, which may differ from the
                ' executable's folder.
                Dim tmpDir As String = IO.Path.Combine(Environment.CurrentDirectory, "ImpCPTmp")
                Dim filename As String = $"{btn}_{Date.Now.ToString("yyyyMMddHHmmss")}.PNG"
                Dim fullPath As String = IO.Path.Combine(tmpDir, filename)

                If Not IO.Directory.Exists(tmpDir) Then
                    IO.Directory.CreateDirectory(tmpDir)
                End If

                Select Case btn

                    Case "BtnVerRPT"
                        My.Resources.Documents_Search.Save(fullPath)

                    Case "BtnVerXML"
                        My.Resources.XML_Data_2.Save(fullPath)

                    Case "BtnExpXML"
                        My.Resources.ExportXML.Save(fullPath)

                    Case "BtnExpPDF"
                        My.Resources.PDF.Save(fullPath)

                End Select

                Return fullPath
            Catch ex As Exception
                ' Unlike the other wrappers here, this one keeps the original exception as the
                ' inner exception.
                Throw New Exception("GetResourceIcon_Path: " & ex.Message, ex)
            End Try
        End Function

#End Region

    End Class
End Namespace
