' Registers a carta porte import module with the host assembly-structure framework: it reports the
' module's name, lists the book structures of its business classes and, when executed, creates the
' database objects and UI configuration the module needs. ExecuteAssemblyBookStructure opens
' connections and transactions, hands them to SqlHelper, runs the base setup and then
' ExecuteAssemblyStructure, and commits only when nothing has thrown; on a failure it rolls back.
' ExecuteAssemblyStructure shows a wait form, then checks default paging, the default subset with
' its source report, buttons and grid layout, the stored procedures, and the printed-format
' report, in that order. Stored procedures, buttons and layouts are inserted only when missing,
' while the subset and the CP_IMPORTGDT report are rewritten on each run.
Imports System.Drawing
Imports System.IO
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace BusinessLayer
''' <summary>
''' Supplies this module's identity and default book structures to the base assembly-structure
''' class, and provisions its database and UI objects when the framework runs it.
''' </summary>
Public Class CLS_Guardata
    Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

    ''' <summary>
    ''' Returned by GetAssemblyName and passed to every GetBookStructure call in
    ''' GetDefaultBookStruct, so each book structure is tagged with this name.
    ''' </summary>
    Public Const m_AssemblyName As String = "Guardata"
    Private Const m_AssemblyDescription As String = ""
    Private Const m_DefaultGuardataExe As String = "Guardata.exe"

    ''' <summary>
    ''' Read from the global configuration when the instance is created; every ExecuteNonQuery call
    ''' that creates a stored procedure runs against it.
    ''' </summary>
    Dim m_ConnectionString As String = Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

    ''' <summary>
    ''' Serves as both lookup key and title for the subset, so a later run finds and updates the
    ''' same record instead of adding another.
    ''' </summary>
    Public Const DefaultSubsetCode As String = "Subset_ImpCartaPorteGDT"


#Region "AssemblyStructure"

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
    ''' Builds one book structure per business class, 17 in all, each created with this module's
    ''' assembly name, and returns them in the order added.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Dim oLista As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)

        oLista.Add(New CLS_CartaPorteOperadorGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPortePropietarioGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteArrendatarioGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteNotificadoGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteAutoTransporteFederalGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteTransporteMaritimoGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteTransporteAereoGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteTransporteFerroviarioGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteTransporteFerroviarioCarroGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaporteUbicacionGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteMercanciaGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_ComplementoCartaPorteGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_ControlImportacionGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_ControlPaginadoGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPortePedimentoGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_CartaPorteGuiaIdentificacionGDT_BAL().GetBookStructure(GetAssemblyName()))
        oLista.Add(New CLS_QRCodeBAL().GetBookStructure(GetAssemblyName()))
        Return oLista
    End Function

    ''' <summary>
    ''' Runs the whole provisioning inside one set of connections and transactions, so a failure in
    ''' any step undoes the SQL work done up to that point.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        Dim oChkConnections As New CLS_CHKConnections

        Try
            oChkConnections.StartConnectionsAndTransactions()

            ' Provisioning runs only if at least one connection property was set by
            ' StartConnectionsAndTransactions; if every property is Nothing the setup is skipped
            ' silently.
            If Not oChkConnections.GetType.GetProperties().All(Function(p) p.GetValue(oChkConnections) Is Nothing) Then
                ' Assigned before ExecuteAssemblyStructure runs, because its stored-procedure
                ' checks and creates go through SqlHelper.
                SqlHelper.CHKConnections = oChkConnections
                MyBase.ExecuteAssemblyBookStructure()
                ExecuteAssemblyStructure()
                oChkConnections.CloseWithCommit()
            End If

            ' Returns 1 whether the work ran or was skipped; failures show up only as the
            ' exception below.
            Return 1

        Catch ex As Exception
            ' Rolls back what this call's connections opened, also when the failure came before
            ' SqlHelper.CHKConnections was assigned.
            If oChkConnections IsNot Nothing Then oChkConnections.CloseWithRollBack()
            ' Rethrows with the message text only, so callers get a plain Exception no matter
            ' which step failed.
            Throw New Exception(ex.Message)
        Finally
            ' Closes the wait form that ExecuteAssemblyStructure opened, on success and on failure
            ' alike.
            If SplashScreenManager.Default IsNot Nothing Then
                If (SplashScreenManager.Default.IsSplashFormVisible) Then SplashScreenManager.Default.CloseWaitForm()

            End If
        End Try

    End Function

    ''' <summary>
    ''' Must run after SqlHelper.CHKConnections is set, so its SQL work takes part in the caller's
    ''' commit or rollback.
    ''' </summary>
    Public Sub ExecuteAssemblyStructure()
        ' Opens the wait form that the Finally block in ExecuteAssemblyBookStructure closes.
        SplashScreenManager.ShowForm(New System.Windows.Forms.Form, GetType(LORVAVEX.MINETRA.CoreFoundation.WaitForm1), True, True, False)
        If SplashScreenManager.Default IsNot Nothing Then
            If (Not SplashScreenManager.Default.IsSplashFormVisible) Then SplashScreenManager.Default.ShowWaitForm()
            SplashScreenManager.Default.SetWaitFormDescription("Guardata: Verificando estructuras...")
        End If

        Dim oCLS_ControlPaginado_BAL As New CLS_ControlPaginado_BAL
        oCLS_ControlPaginado_BAL.VerifyDefaultPaginado()

        ' The subset comes before the stored procedures and the printed-format report; each step
        ' throws on failure, which stops the steps after it.
        VerifySubConjuntos()
        VerifyStoreProcedure()

        VerifyReport()
    End Sub

#End Region

#Region "Store Procedure"
    ''' <summary>
    ''' Creates the import-control procedures through CLS_ControlImportacionGDT_BAL, then the report
    ''' and QR procedures defined in this class.
    ''' </summary>
    Private Sub VerifyStoreProcedure()

        Dim oCLSControlImportacion As New CLS_ControlImportacionGDT_BAL

        oCLSControlImportacion.CreateSPValidAndInsert()
        oCLSControlImportacion.CreateSPGetXML()
        oCLSControlImportacion.CreateSPUpdateImportadoControlImportacion()
        oCLSControlImportacion.CreateSPGetFolAct() 'consultar el folio actual
        CreateSPRepImpresa()
        CreateSPGetQRCode()
    End Sub

    ''' <summary>
    ''' Creates each printed-format stored procedure that does not yet exist by filling the
    ''' placeholders of a SQL template stored as a resource. A procedure that already exists is left
    ''' as it is, so changing a template has no effect on databases where the procedure has already
    ''' been created.
    ''' </summary>
    Public Sub CreateSPRepImpresa()
        Try
            Dim oCLS_MAESTRA As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
            ' Header table names are resolved at run time through CLS_MAESTRA and put in place of
            ' <BOOKNAME>; the later procedures use fixed table names instead.
            Dim m_GMAESTRATableName As String = oCLS_MAESTRA.GetHeaderTableName("GMAESTRA")
            Dim m_gComprobanteENC As String = oCLS_MAESTRA.GetHeaderTableName("gComprobanteENC")

            ' <SISTEMA> becomes "GDT" in every template, which matches the _GDT suffix of the
            ' procedure names being checked.
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_Maestra") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_Maestra.Replace("<SISTEMA>", "GDT").Replace("<BOOKNAME>", m_GMAESTRATableName).Replace("SAT", ""), m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_gComprobantesEnc") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_gComprobantesEnc.Replace("<SISTEMA>", "GDT").Replace("<BOOKNAME>", m_gComprobanteENC).Replace("<SAT>", ""), m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_gComprobantesDet") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_gComprobantesDet.Replace("<SISTEMA>", "GDT").Replace("<BOOKNAME>", "GCOMPROBANTEENC").Replace("<SAT>", ""), m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_Ubicacion") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicacion.Replace("<SISTEMA>", "GDT").Replace("<BOOKNAME>", "CARTAPORTEUBICACIONGDT"), m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_Ubicaciones") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicaciones.Replace("<SISTEMA>", "GDT").Replace("<BOOKNAME>", "CARTAPORTEUBICACIONGDT"), m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_DATOS_MERCANCIAS_GDT") Then
                ' Besides the book name, this template has placeholders for the pedimento and guia
                ' detail tables, which are mapped to their GDT tables.
                SqlHelper.ExecuteNonQuery(My.Resources.usp_DATOS_MERCANCIAS.Replace("<SISTEMA>", "GDT").Replace("<BOOKNAME>", "CARTAPORTEMERCANCIAGDT").Replace("<CartaPortePedimentossatDET>", "CartaPortePedimentosGDTDET").Replace("<CartaPorteGuiasIdentificacionsatDET>", "CartaPorteGuiasIdentificacionGDTDET"), m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_AUTOTRANSPORTE") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTE.Replace("<SISTEMA>", "GDT").Replace("<BOOKNAME>", "CARTAPORTEAUTOTRANSPORTEFEDERALGDT").Replace("<BOOKNAMEDET>", "CARTAPORTEAUTOTRANSPORTEFEDERALGDTDET"), m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_AUTOTRANSPORTEDET") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTEDET.Replace("<SISTEMA>", "GDT").Replace("<BOOKNAME>", "CARTAPORTEAUTOTRANSPORTEFEDERALGDT").Replace("<BOOKNAMEDET>", "CARTAPORTEAUTOTRANSPORTEFEDERALGDTDET"), m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_TIPOSFIGURA") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_TIPOSFIGURA.Replace("<SISTEMA>", "GDT"), m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_GDT_CartaPorte") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_CartaPorte.Replace("<SISTEMA>", "GDT"), m_ConnectionString)
            End If
        Catch ex As Exception
            ' Adds the method name to the message so the failing step can be told apart once
            ' ExecuteAssemblyBookStructure wraps it again.
            Throw New Exception(String.Format("CreateSPRepImpresa: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Creates the QR code procedure from its template if it is missing, putting in "GDT", the
    ''' resolved QR code header table name and the book id.
    ''' </summary>
    Public Sub CreateSPGetQRCode()

        Try
            Dim m_eFact_QRCodeTableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_QRCode")

            If Not SqlHelper.StoreProcedureExists("USP_GetQRCodeGDT") Then
                SqlHelper.ExecuteNonQuery(My.Resources.RPT_USP_GetQRCode.Replace("<satelite>", "GDT").Replace("<bookid>", 98).Replace("<BOOKNAME>", m_eFact_QRCodeTableName), m_ConnectionString)
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPGetXML: {0}", ex.Message))
        End Try
    End Sub

#End Region

#Region "SubSet"

    Private Sub VerifySubConjuntos()
        Call GetOrCreateDefaultSubset()
    End Sub

    ''' <summary>
    ''' Loads the subset by DefaultSubsetCode or starts a new one, then sets its flags every time,
    ''' so manual changes to them are overwritten on each run. Returns the saved id, which the
    ''' buttons and the layout are keyed on.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As Integer

        Dim m_SubsetBAL As New CLS_SubSet
        Dim m_SubsetInfo As CLS_SubsetInfo
        m_SubsetInfo = m_SubsetBAL.GetSubSetConfiguration(DefaultSubsetCode)
        If m_SubsetInfo Is Nothing Then
            m_SubsetInfo = New CLS_SubsetInfo
        End If
        m_SubsetInfo.Code = DefaultSubsetCode
        m_SubsetInfo.Title = DefaultSubsetCode
        m_SubsetInfo.AllowEdit = False
        m_SubsetInfo.AllowNew = False
        m_SubsetInfo.AllowDelete = False
        m_SubsetInfo.DisplayEmailButton = False
        m_SubsetInfo.DisplayExcelButton = True
        m_SubsetInfo.DisplayPreviewButton = True
        ' The source report is created or updated first, and its id links the subset to it as a
        ' report-filter source.
        m_SubsetInfo.SourceId = GetOrCreateReporteCP_IMPORT()
        m_SubsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.ReportFilter
        ' The id returned by Save is used for the button and layout steps below, so these run
        ' against both new and existing subsets.
        Dim SubSetId As Integer = m_SubsetBAL.Save(m_SubsetInfo)
        CreateOptionProcesDefaultSubset(SubSetId)

        Savelayout(SubSetId)

        Return SubSetId

    End Function

    ''' <summary>
    ''' Creates or refreshes the CP_IMPORTGDT report that the default subset reads from, and returns
    ''' its id.
    ''' </summary>
    Public Function GetOrCreateReporteCP_IMPORT() As Integer
        Try
            Dim m_ReportId As Integer = 0
            Dim m_ReportName As String = "CP_IMPORTGDT"
            Dim oCLS_MAESTRA As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
            Dim m_GMAESTRATableName As String = oCLS_MAESTRA.GetHeaderTableName("GMAESTRA")
            Dim m_REPBAL As New CLS_ReportBAL
            Dim m_REPINFO As CLS_ReportInfo = m_REPBAL.GetReport(m_ReportName)
            Dim sqlStmt As String = My.Resources.CP_IMPORTGDT
            ' The template's <BOOKNAME> becomes the resolved header table name, the same one the
            ' printed-format procedures use.
            sqlStmt = sqlStmt.Replace("<BOOKNAME>", m_GMAESTRATableName)

            ' A report that is missing, or found with a non-positive id, is replaced by a new
            ' object, so Save treats it as new.
            If m_REPINFO Is Nothing OrElse m_REPINFO.Id <= 0 Then
                m_REPINFO = New CLS_ReportInfo
            End If
            With m_REPINFO
                .Name = m_ReportName
                .Description = "COMPROBANTES CON CARTAPORTE GDT"
                .ReportType = CLS_ReportInfo.eReportType.Report
                .SQLStatement = sqlStmt
                ' Set to True just above the check below, so this method saves the report and its
                ' questions on every run.
                .ActualizarPorChk = True

                Dim m_Preguntas As New List(Of CLS_ReportQuestionInfo)
                Dim m_Pregunta As New CLS_ReportQuestionInfo
                m_Pregunta.FilterName = "@ANIO"
                m_Pregunta.FilterPrompt = "AÑO"
                m_Pregunta.FieldType = "NUMERO"
                m_Pregunta.CompareOperator = "="
                ' Year and month prompts use the help lists returned by the year and month help
                ' classes; RFC and CANCELADOS are free text.
                m_Pregunta.HelpId = CLS_AniosBAL.GetHelp_Anios
                m_Preguntas.Add(m_Pregunta)

                m_Pregunta = New CLS_ReportQuestionInfo
                m_Pregunta.FilterName = "@MES"
                m_Pregunta.FilterPrompt = "MES"
                m_Pregunta.FieldType = "NUMERO"
                m_Pregunta.CompareOperator = "="
                m_Pregunta.HelpId = CLS_MesesBAL.GetHelp_Meses
                m_Preguntas.Add(m_Pregunta)

                m_Pregunta = New CLS_ReportQuestionInfo
                m_Pregunta.FilterName = "@RFC"
                m_Pregunta.FilterPrompt = "RFC"
                m_Pregunta.FieldType = "TEXTO"
                m_Pregunta.CompareOperator = "="
                m_Preguntas.Add(m_Pregunta)


                m_Pregunta = New CLS_ReportQuestionInfo
                m_Pregunta.FilterName = "@CANCELADOS"
                m_Pregunta.FilterPrompt = "CANCELADOS (SI/NO)"
                ' Defaults to NO, so the prompt is prefilled with NO until the user changes it.
                m_Pregunta.DefaultValue = "NO"
                m_Pregunta.FieldType = "TEXTO"
                m_Pregunta.CompareOperator = "="
                m_Preguntas.Add(m_Pregunta)


                If .ActualizarPorChk Then
                    m_ReportId = m_REPBAL.Save(m_REPINFO, m_Preguntas)
                End If

                ' When the report object has a positive id, that id wins over the value returned
                ' by Save.
                If .Id > 0 Then
                    m_ReportId = .Id
                End If
            End With
            Return m_ReportId
        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateReporteCP_IMPORT: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Adds four process buttons to the subset, each one launching the import executable with a
    ''' different action code. A button is saved only when FindBy finds no match, so reruns do not
    ''' duplicate buttons, and buttons that already exist are not updated.
    ''' </summary>
    Public Sub CreateOptionProcesDefaultSubset(SUBSETID As Integer)

        Dim oCLS_Button As New CLS_Button
        Dim oButtonInfo As CLS_ButtonInfo
        Dim oListabuttons As New List(Of CLS_ButtonInfo)
        Dim pathIconButtonTmp As String = ""

        Dim idIconButton As Integer = 0

        'Button para ver el XML del registro seleccionado
        oButtonInfo = New CLS_ButtonInfo
        With oButtonInfo
            .ProgramName = "Minetra"
            .ProgramSectionName = "Subconjunto"
            .IdConfiguracion = SUBSETID
            .Prompt = "Ver XML"
        End With
        ' The lookup object holds the program, section, subset id and prompt, and is then filled
        ' in and saved, so those key fields are stored exactly as searched.
        oListabuttons = oCLS_Button.FindBy(oButtonInfo)
        If oListabuttons Is Nothing OrElse oListabuttons.Count() <= 0 Then

            With oButtonInfo
                .Description = "Opcion para ver el XML del registro seleccionado."
                .ProcessType = CLS_ButtonInfo.eType.Process
                .MinetraOptionType = 0 'ninguno
                .Enabled = True

                .ExeFullPath = "ImportacionCartaPorte.exe" 'Nombre de la MDI que se llamara
                ' The & tokens are parameters passed to the executable; ICAR, ICAT, ICAS and ICAI
                ' are the only things that differ between the four buttons' parameters.
                .ExeParameters = "&USR &PASS ICAR &UUID" 'Se le manda como Parámetro el UUID

                pathIconButtonTmp = GetResourceIcon_Path("BtnVerXML")
                ' The icon is used only if the resource file was really written, which rules out
                ' prompts without a matching icon case.
                If Not String.IsNullOrEmpty(pathIconButtonTmp) AndAlso System.IO.File.Exists(pathIconButtonTmp) Then
                    .IconPath = pathIconButtonTmp
                End If

                idIconButton = oCLS_Button.Save(oButtonInfo)
                ' Upload needs the id returned by Save, so it happens after saving, and only when
                ' an icon path was set above.
                If .IconPath IsNot Nothing Then oCLS_Button.UploadIconImageFile(idIconButton, pathIconButtonTmp, gUsuario.Iniciales)

            End With
        End If

        'Button para exportar el XML del registro seleccionado
        oButtonInfo = New CLS_ButtonInfo
        With oButtonInfo
            .ProgramName = "Minetra"
            .ProgramSectionName = "Subconjunto"
            .IdConfiguracion = SUBSETID
            .Prompt = "Exportar XML"
        End With
        oListabuttons = oCLS_Button.FindBy(oButtonInfo)
        If oListabuttons Is Nothing OrElse oListabuttons.Count() <= 0 Then

            With oButtonInfo
                .Description = "Opcion para exportar el XML del registro seleccionado."
                .ProcessType = CLS_ButtonInfo.eType.Process
                .MinetraOptionType = 0 'ninguno
                .Enabled = True

                .ExeFullPath = "ImportacionCartaPorte.exe" 'Nombre de la MDI que se llamara
                .ExeParameters = "&USR &PASS ICAT &UUID" 'Se le manda como Parámetro el UUID

                pathIconButtonTmp = GetResourceIcon_Path("BtnExpXML")
                If Not String.IsNullOrEmpty(pathIconButtonTmp) AndAlso System.IO.File.Exists(pathIconButtonTmp) Then
                    .IconPath = pathIconButtonTmp
                End If

                idIconButton = oCLS_Button.Save(oButtonInfo)
                If .IconPath IsNot Nothing Then oCLS_Button.UploadIconImageFile(idIconButton, pathIconButtonTmp, gUsuario.Iniciales)

            End With
        End If

        'Button para exportar el PDF del registro seleccionado
        oButtonInfo = New CLS_ButtonInfo
        With oButtonInfo
            .ProgramName = "Minetra"
            .ProgramSectionName = "Subconjunto"
            .IdConfiguracion = SUBSETID
            .Prompt = "Exportar PDF"
        End With
        oListabuttons = oCLS_Button.FindBy(oButtonInfo)
        If oListabuttons Is Nothing OrElse oListabuttons.Count() <= 0 Then

            With oButtonInfo
                .Description = "Opcion para exportar el PDF del registro seleccionado."
                .ProcessType = CLS_ButtonInfo.eType.Process
                .MinetraOptionType = 0 'ninguno
                .Enabled = True

                .ExeFullPath = "ImportacionCartaPorte.exe" 'Nombre de la MDI que se llamara
                .ExeParameters = "&USR &PASS ICAS &UUID" 'Se le manda como Parámetro el UUID

                pathIconButtonTmp = GetResourceIcon_Path("BtnExpPDF")
                If Not String.IsNullOrEmpty(pathIconButtonTmp) AndAlso System.IO.File.Exists(pathIconButtonTmp) Then
                    .IconPath = pathIconButtonTmp
                End If

                idIconButton = oCLS_Button.Save(oButtonInfo)
                If .IconPath IsNot Nothing Then oCLS_Button.UploadIconImageFile(idIconButton, pathIconButtonTmp, gUsuario.Iniciales)

            End With
        End If



        'Button para ver la Representacion Impresa del registro seleccionado
        oButtonInfo = New CLS_ButtonInfo
        With oButtonInfo
            .ProgramName = "Minetra"
            .ProgramSectionName = "Subconjunto"
            .IdConfiguracion = SUBSETID
            .Prompt = "Ver Formato"
        End With
        oListabuttons = oCLS_Button.FindBy(oButtonInfo)
        If oListabuttons Is Nothing OrElse oListabuttons.Count() <= 0 Then

            With oButtonInfo
                .Description = "Opcion para ver Representacion Impresa del registro seleccionado."
                .ProcessType = CLS_ButtonInfo.eType.Process
                .MinetraOptionType = 0 'ninguno
                .Enabled = True

                .ExeFullPath = "ImportacionCartaPorte.exe" 'Nombre de la MDI que se llamara
                .ExeParameters = "&USR &PASS ICAI &UUID" 'Se le manda como Parámetro el UUID

                pathIconButtonTmp = GetResourceIcon_Path("BtnVerRPT")
                If Not String.IsNullOrEmpty(pathIconButtonTmp) AndAlso System.IO.File.Exists(pathIconButtonTmp) Then
                    .IconPath = pathIconButtonTmp
                End If

                idIconButton = oCLS_Button.Save(oButtonInfo)
                If .IconPath IsNot Nothing Then oCLS_Button.UploadIconImageFile(idIconButton, pathIconButtonTmp, gUsuario.Iniciales)

            End With
        End If

    End Sub


    ''' <summary>
    ''' Saves the default grid layout for this subset from a resource XML, keyed by form name,
    ''' layout name and subset id.
    ''' </summary>
    Private Sub Savelayout(ByVal SubSetId As Integer)
        Dim oCLS_eControlLayout_BAL As New CLS_eControlLayout_BAL
        Dim oGLOBALCONTROLLAYOUT As New CLS_eControlLayout_Info
        Dim oCLS_FuncionesGenerales_BAL As New CLS_FuncionesGenerales_BAL

        oGLOBALCONTROLLAYOUT.IsDefault = True
        oGLOBALCONTROLLAYOUT.FormName = "SUBSET"
        oGLOBALCONTROLLAYOUT.LayoutName = "SubsetGridView"
        oGLOBALCONTROLLAYOUT.LayoutXml = My.Resources.LayoutSubset_CPImpCartaPorteGDT
        oGLOBALCONTROLLAYOUT.ExtraKey = SubSetId

        ' An existing layout for this key is never replaced, so layouts changed later are kept
        ' across runs.
        If Not oCLS_FuncionesGenerales_BAL.LayoutExists(oGLOBALCONTROLLAYOUT.FormName, oGLOBALCONTROLLAYOUT.LayoutName, oGLOBALCONTROLLAYOUT.ExtraKey) Then
            oCLS_eControlLayout_BAL.SaveDefaultLayout(oGLOBALCONTROLLAYOUT)
        End If

    End Sub

    ''' <summary>
    ''' Writes the button's icon resource as a PNG in the ImpCPTmp folder under the current
    ''' directory and returns its path.
    ''' </summary>
    Private Function GetResourceIcon_Path(ByVal btn As String) As String
        Try
            Dim pathIconButtonTmp As String = Path.Combine(System.Environment.CurrentDirectory, "ImpCPTmp")
            ' The name is the button key, an underscore and a 14-digit timestamp down to the
            ' second, e.g. BtnExpPDF_ followed by 14 digits plus .PNG.
            Dim nameArchivo As String = String.Format("{0}_{1}.PNG", btn, Now.ToString("yyyyMMddHHmmss"))
            Dim fileNamePath As String = Path.Combine(pathIconButtonTmp, nameArchivo)

            ' Crear la carpeta si NO existe
            If Not Directory.Exists(pathIconButtonTmp) Then
                Directory.CreateDirectory(pathIconButtonTmp)
            End If

            ' An unknown key writes no file but still returns the path; the File.Exists check in
            ' the caller then skips the icon.
            Select Case btn
                Case "BtnVerRPT"
                    My.Resources.Documents_Search.Save(fileNamePath)
                Case "BtnVerXML"
                    My.Resources.XML_Data_2.Save(fileNamePath)
                Case "BtnExpXML"
                    My.Resources.ExportXML.Save(fileNamePath)
                Case "BtnExpPDF"
                    My.Resources.PDF.Save(fileNamePath)
            End Select

            Return fileNamePath
        Catch ex As Exception
            Throw New Exception("GetResourceIcon_Path: " & ex.Message, ex)
        End Try

    End Function

#End Region
#Region "Dashboard"

    Private Sub VerifyDashBoard()
        Call GetOrCreateReporteImportacionCartaPorte()
    End Sub

    Public Sub GetOrCreateReporteImportacionCartaPorte()
        Try
            Dim m_ReportId As Integer = 0
            Dim m_ReportName As String = "ImportacionCartaPorteGDT"
            Dim m_REPBAL As New CLS_ReportBAL
            Dim m_REPINFO As CLS_ReportInfo = m_REPBAL.GetReport(m_ReportName)
            ' The SQL is only a placeholder.
            Dim sqlStmt As String = "select 1"

            If m_REPINFO Is Nothing OrElse m_REPINFO.Id <= 0 Then
                m_REPINFO = New CLS_ReportInfo
            End If
            With m_REPINFO
                .Name = m_ReportName
                .Description = "Representacion Impresa"
                .ReportType = CLS_ReportInfo.eReportType.Report
                .SQLStatement = sqlStmt

                Dim m_Preguntas As New List(Of CLS_ReportQuestionInfo)
                Dim m_Pregunta As New CLS_ReportQuestionInfo
                m_Pregunta.FilterName = "@gMaestraIds"
                m_Pregunta.FilterPrompt = "Num_Doc"
                m_Pregunta.FieldType = "TEXTO"
                m_Pregunta.CompareOperator = "="
                m_Preguntas.Add(m_Pregunta)

                ' ActualizarPorChk is not set here, so saving depends on the value loaded with the
                ' report or the default of a new CLS_ReportInfo.
                If .ActualizarPorChk Then
                    m_ReportId = m_REPBAL.Save(m_REPINFO, m_Preguntas)
                End If

                If .Id > 0 Then
                    m_ReportId = .Id
                End If
            End With

            ' The .rpt file is attached only when the same flag allows saving, and it is linked to
            ' the report id through ProgramSec and IdSec.
            If m_REPINFO.ActualizarPorChk = True Then
                Dim rptBytes() As Byte = My.Resources.Rpt_ComplementoCartaPorteGDTV1
                Dim oCLS_FileAttach As New CLS_FileAttach()
                Dim oCLS_FileAttachInfo As New CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES",
                                                                          .IdSec = m_ReportId,
                                                                          .AttachDate = Now,
                                                                          .FileName = "Rpt_ComplementoCartaPorteGDTV1.rpt",
                                                                          .FileData = rptBytes
                                                                          }
                oCLS_FileAttach.Save(oCLS_FileAttachInfo)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateReporteImportacionCartaPorte: {0}", ex.Message))
        End Try
    End Sub
#End Region

#Region "Reporte"
    ''' <summary>
    ''' Runs as the last step of ExecuteAssemblyStructure, after the stored procedures have been
    ''' checked.
    ''' </summary>
    Private Sub VerifyReport()
        GetOrCreateReporteImportacionCartaPorte()
    End Sub
#End Region

End Class
End Namespace
