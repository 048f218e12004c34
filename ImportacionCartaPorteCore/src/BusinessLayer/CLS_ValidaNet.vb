' Sets up the database objects behind the "ValidaNet" assembly: its book structures, report stored
' procedures, a default subset backed by a report, that subset's action buttons and grid layout,
' and a print report with an attached .rpt file. ExecuteAssemblyBookStructure opens connections
' and a transaction through CLS_CHKConnections and publishes them on SqlHelper.CHKConnections. It
' then runs the base step and ExecuteAssemblyStructure, and commits, or rolls back on any
' exception. ExecuteAssemblyStructure shows a wait form and calls the paging, subset,
' stored-procedure and report checks in that order. Most steps create an object only when a lookup
' by name or key finds nothing, so repeated runs leave existing objects as they are.
Imports System.Linq
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports System.Windows.Forms

Namespace BusinessLayer
''' <summary>
''' Plugs into the CLS_AssemblyStructure base by overriding its identity members and book-structure
''' list, and adds the provisioning steps the base does not perform.
''' </summary>
Public Class CLS_ValidaNet
    Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure


    ''' <summary>
    ''' Every GetBookStructure call in GetDefaultBookStruct receives this value through
    ''' GetAssemblyName, so all books are registered under the same assembly name.
    ''' </summary>
    Public Const m_AssemblyName As String = "ValidaNet"

    Private Const m_AssemblyDescription As String = ""
    Private Const m_DefaultValidaNetExe As String = "ValidaNEt.exe"

    ''' <summary>
    ''' Captured once in the constructor from CONFIG.SystemConnectionString and passed to every
    ''' ExecuteNonQuery that creates a stored procedure in this class.
    ''' </summary>
    Private m_ConnectionString As String

    ''' <summary>
    ''' Serves as the lookup key for the subset configuration and is written back as both its Code
    ''' and Title, so renaming it makes the next run create a second subset.
    ''' </summary>
    Public Const DefaultSubsetCode As String = "Subset_ImpCartaPorteVAL"

    Public Sub New()
        m_ConnectionString = CONFIG.SystemConnectionString

    End Sub

    Public Overrides Function GetAssemblyName() As String
        Return m_AssemblyName
    End Function

    Public Overrides Function GetAssemblyDescription() As String
        Return m_AssemblyDescription
    End Function

    ''' <summary>
    ''' With no Return statement, Visual Basic returns Nothing, so no icon is supplied.
    ''' </summary>
    Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
    End Function

    Public Overrides Function GetAssemblyUrl() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Builds a new list on each call, with seventeen book structures tagged with this assembly's
    ''' name; the QR code structure comes from the Facturak business layer rather than this
    ''' namespace.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        Return New List(Of CLS_BookStructure) From
                {New CLS_CartaPorteOperadorVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPortePropietarioVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteArrendatarioVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteNotificadoVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteAutoTransporteFederalVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteTransporteMaritimoVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteTransporteAereoVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteTransporteFerroviarioVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteTransporteFerroviarioCarroVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaporteUbicacionVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteMercanciaVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_ComplementoCartaPorteVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_ControlImportacionVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_ControlPaginadoVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPortePedimentoVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New CLS_CartaPorteGuiaIdentificacionVAL_BAL().GetBookStructure(GetAssemblyName()),
                 New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL().GetBookStructure(GetAssemblyName())}
    End Function

    ''' <summary>
    ''' Returns 1 whenever no exception escapes, including the case where the connection check below
    ''' skips all work.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        Dim ret As Integer

        Dim chkCon As New CLS_CHKConnections()
        Try
            'Inicia las conexiones y la transaccion
            chkCon.StartConnectionsAndTransactions()
            'Verifica que todas las conexiones se hayan inicializado

            If chkCon.GetType().GetProperties().All(Function(p)
                                                        Return p.GetValue(chkCon) Is Nothing
                                                    End Function) = False Then
                ' Assigned before the base and structure steps so that the SqlHelper calls they
                ' make can find the open connections.
                SqlHelper.CHKConnections = chkCon

                ' Order is fixed: the base book-structure step first, then this class's paging,
                ' subsets, procedures and reports, and only then the commit.
                MyBase.ExecuteAssemblyBookStructure()

                ExecuteAssemblyStructure()
                'Finaliza la transaccion
                chkCon.CloseWithCommit()
            End If

            ret = 1
        Catch ex As Exception
            ' Rolls back what this call's connections opened.
            If chkCon IsNot Nothing Then
                ' Any failure in either step rolls back the transaction that
                ' StartConnectionsAndTransactions opened.
                chkCon.CloseWithRollBack()
            End If

            ' Only the message is carried into the new exception; callers see neither the original
            ' type nor its stack trace.
            Throw New Exception(ex.Message)
        Finally
            ' Closes the wait form that ExecuteAssemblyStructure opened, whether the run succeeded
            ' or failed.
            If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                SplashScreenManager.Default.CloseWaitForm()
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Shows a wait form, then runs the checks in order. VerifySubConjuntos creates or updates the
    ''' CP_IMPORTVAL report and the subset, and VerifyReport runs last.
    ''' </summary>
    Public Sub ExecuteAssemblyStructure()
        'WaitForm1
        SplashScreenManager.ShowForm(New Form(), GetType(WaitForm1), True, True, False)
        If SplashScreenManager.Default IsNot Nothing Then
            ' ShowWaitForm is called only if ShowForm did not already make the form visible, so it
            ' is never shown twice.
            If Not SplashScreenManager.Default.IsSplashFormVisible Then SplashScreenManager.Default.ShowWaitForm()
            SplashScreenManager.Default.SetWaitFormDescription("ValidaNet: Verificando estructuras...")
        End If

        Dim oCLS_ControlPaginado_BAL = New CLS_ControlPaginado_BAL
        oCLS_ControlPaginado_BAL.VerifyDefaultPaginado()
        VerifySubConjuntos()
        VerifyStoreProcedure()
        VerifyReport()
    End Sub

    ''' <summary>
    ''' Creates the control-import procedures through CLS_ControlImportacionVAL_BAL, then the QR
    ''' code procedure, then the printed-representation procedures.
    ''' </summary>
    Private Sub VerifyStoreProcedure()
        Dim oControlImportacion = New CLS_ControlImportacionVAL_BAL()
        oControlImportacion.CreateSPValidAndInsert()
        oControlImportacion.CreateSPGetXML()
        oControlImportacion.CreateSPUpdateImportadoControlImportacion()
        oControlImportacion.CreateSPGetFolAct()
        CreateSPGetQRCode()
        CreateSPRepImpresa()
    End Sub

    Private Sub VerifyReport()
        GetOrCreateReporteImportacionCartaPorte()
    End Sub
    ''' <summary>
    ''' Each block checks for a procedure by name and, only when it is absent, runs a script from
    ''' the resources after replacing its placeholders. An existing procedure is never altered, so a
    ''' changed resource script reaches a database only after that procedure has been dropped.
    ''' </summary>
    Public Sub CreateSPRepImpresa()
        Try
            Dim DL As New CLS_MAESTRA
            ' The physical table names are resolved through CLS_MAESTRA from the logical book
            ' names and substituted into the scripts below.
            Dim HeaderBookName As String = DL.GetHeaderTableName("eFact_ReceivedCFD")
            Dim HeaderBookNameTIPO As String = DL.GetHeaderTableName("eFact_OperType")
            Dim HeaderBookNameEnc As String = DL.GetHeaderTableName("eFact_SRecibidas09")
            Dim detailBookName As String = DL.GetDetailTableName("eFact_SRecibidas09")

            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_CFD") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_CFD
                ' The <BOOKNAME> placeholder takes the received-CFD header table and <OperType>
                ' takes the operation-type header table.
                sp_statement = sp_statement.Replace("<BOOKNAME>", HeaderBookName).Replace("<OperType>", HeaderBookNameTIPO)
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09Enc") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09Enc
                sp_statement = sp_statement.Replace("<BOOKNAME>", HeaderBookNameEnc)
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09DET") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09DET
                ' "<BOOKNAMEENC>" is unaffected by replacing "<BOOKNAME>" first, because its next
                ' character after the shared prefix is "E", not ">", so the order of these Replace
                ' calls does not matter.
                sp_statement = sp_statement.Replace("<BOOKNAME>", detailBookName).Replace("<BOOKNAMEENC>", HeaderBookNameEnc)
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

            ' Shared templates take <SISTEMA> = "VAL" and fixed table names. The existence check
            ' uses the VAL-suffixed procedure name, so the name the script creates must match it,
            ' or the script would run again on every start.
            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_Ubicacion") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicacion
                sp_statement = sp_statement.Replace("<SISTEMA>", "VAL").Replace("<BOOKNAME>", "CARTAPORTEUBICACIONVAL")
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_Ubicaciones") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicaciones
                sp_statement = sp_statement.Replace("<SISTEMA>", "VAL").Replace("<BOOKNAME>", "CARTAPORTEUBICACIONVAL")
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_DATOS_MERCANCIAS_VAL") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_DATOS_MERCANCIAS
                ' Four placeholders map to the VAL merchandise, pedimento and identification-guide
                ' tables; only the exact bracketed tokens are replaced.
                sp_statement = sp_statement.Replace("<SISTEMA>", "VAL").Replace("<BOOKNAME>", "CARTAPORTEMERCANCIAVAL").Replace("<CartaPortePedimentossatDET>", "CartaPortePedimentosVALDET").Replace("<CartaPorteGuiasIdentificacionsatDET>", "CartaPorteGuiasIdentificacionVALDET")
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_AUTOTRANSPORTE") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTE
                ' Replacing "<BOOKNAME>" before "<BOOKNAMEDET>" is harmless, since the longer
                ' token has "D" where the shorter one has ">".
                sp_statement = sp_statement.Replace("<SISTEMA>", "VAL").Replace("<BOOKNAME>", "CARTAPORTEAUTOTRANSPORTEFEDERALVAL").Replace("<BOOKNAMEDET>", "CARTAPORTEAUTOTRANSPORTEFEDERALVALDET")
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_AUTOTRANSPORTEDET") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTEDET
                sp_statement = sp_statement.Replace("<SISTEMA>", "VAL").Replace("<BOOKNAME>", "CARTAPORTEAUTOTRANSPORTEFEDERALVAL").Replace("<BOOKNAMEDET>", "CARTAPORTEAUTOTRANSPORTEFEDERALVALDET")
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_TIPOSFIGURA") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_TIPOSFIGURA
                ' Only <SISTEMA> is substituted in this template; any table names it uses are
                ' fixed in the resource itself.
                sp_statement = sp_statement.Replace("<SISTEMA>", "VAL")
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_CartaPorte") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_COMPROBANTE_CARTA_PORTE_CartaPorte
                sp_statement = sp_statement.Replace("<SISTEMA>", "VAL")
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If
            ' These resource scripts contain no placeholders and are executed verbatim.
            If Not SqlHelper.StoreProcedureExists("usp_RPT_GET_COMERCIOEXTERIORVAL") Then
                SqlHelper.ExecuteNonQuery(My.Resources.usp_RPT_GET_COMERCIOEXTERIORVAL, m_ConnectionString)
            End If

            If Not SqlHelper.StoreProcedureExists("usp_RPT_GETCOMPROBANTESVAL") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_GETCOMPROBANTESVAL
                ' Three placeholders receive the received-CFD header, the SRecibidas09 header and
                ' the SRecibidas09 detail table names; "<SRecibidas09>" and "<SRecibidas09D>" stay
                ' distinct because of the closing bracket.
                sp_statement = sp_statement.Replace("<eFact_ReceivedCFD>", HeaderBookName).Replace("<SRecibidas09>", HeaderBookNameEnc).Replace("<SRecibidas09D>", detailBookName)
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If


            If Not SqlHelper.StoreProcedureExists("USP_RPT_GETFACTURASPAGOSVAL") Then
                SqlHelper.ExecuteNonQuery(My.Resources.USP_RPT_GETFACTURASPAGOSVAL, m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("USP_RPT_GETPAGOSVAL") Then
                SqlHelper.ExecuteNonQuery(My.Resources.USP_RPT_GETPAGOSVAL, m_ConnectionString)
            End If
            If Not SqlHelper.StoreProcedureExists("usp_RPT_ValidanetRetenciones") Then
                Dim sp_statement As String
                sp_statement = My.Resources.usp_RPT_ValidanetRetenciones
                ' Only the SRecibidas09 header table name is substituted here.
                sp_statement = sp_statement.Replace("<SRecibidas09>", HeaderBookNameEnc)
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message so that the failing step can be
            ' identified from ExecuteAssemblyBookStructure's rethrown message.
            Throw New Exception(String.Format("CreateSPRepImpresa: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Creates the QR code query procedure for VAL once, filling in the QR header table name
    ''' resolved through CLS_MAESTRA.
    ''' </summary>
    Public Sub CreateSPGetQRCode()
        Try
            Dim HeaderBookNameQR As String
            HeaderBookNameQR = New CLS_MAESTRA().GetHeaderTableName("eFact_QRCode")
            If Not SqlHelper.StoreProcedureExists("USP_GetQRCodeVAL") Then
                Dim sp_statement As String
                sp_statement = My.Resources.RPT_USP_GetQRCode
                ' Replace takes strings, so the integer 97 is converted implicitly to the text
                ' "97" before substitution.
                sp_statement = sp_statement.Replace("<satelite>", "VAL").Replace("<bookid>", 97).Replace("<BOOKNAME>", HeaderBookNameQR)
                SqlHelper.ExecuteNonQuery(sp_statement, m_ConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateSPGetXML: {0}", ex.Message))
        End Try
    End Sub

    Private Sub VerifySubConjuntos()
        GetOrCreateDefaultSubset()
    End Sub
    ''' <summary>
    ''' Loads the subset by DefaultSubsetCode or starts a new one, rewrites all of its settings, and
    ''' saves it. The id that Save returns then keys the buttons and the layout, so any manual
    ''' change to these fields is overwritten on each run.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As Integer
        Dim oSubSetDB As New InternalBooks.CLS_SubSet()
        Dim info As CLS_SubsetInfo = oSubSetDB.GetSubSetConfiguration(DefaultSubsetCode)

        ' A missing configuration yields a fresh CLS_SubsetInfo; Save is then expected to insert
        ' it and return the new id.
        If info Is Nothing Then
            info = New CLS_SubsetInfo
        End If

        info.Code = DefaultSubsetCode
        info.Title = DefaultSubsetCode
        info.AllowEdit = False
        info.AllowNew = False
        info.AllowDelete = False
        info.DisplayEmailButton = False
        info.DisplayExcelButton = True
        info.DisplayPreviewButton = True
        ' The report is created or updated first so that its id can be used as the subset's data
        ' source.
        info.SourceId = GetOrCreateReporteCP_IMPORT()
        info.SourceType = CLS_SubsetInfo.eSubSetSourceType.REPORTE

        Dim intSubSetId As Integer = oSubSetDB.Save(info)
        CreateOptionProcesDefaultSubset(intSubSetId)
        Savelayout(intSubSetId)
        Return intSubSetId

    End Function
    ''' <summary>
    ''' Builds the CP_IMPORTVAL report's SQL from the resource template and two resolved table
    ''' names, saves it with four filters, and returns the report id.
    ''' </summary>
    Public Function GetOrCreateReporteCP_IMPORT() As Integer
        Try
            Dim result As Integer = 0
            Dim repName As String = "CP_IMPORTVAL"

            'Obtener el nombre de las tablas. 
            Dim oMaestraDAC As New CLS_MAESTRA()
            Dim BookNameHead As String = oMaestraDAC.GetHeaderTableName("eFact_ReceivedCFD")
            Dim BookNameHead2 As String = oMaestraDAC.GetHeaderTableName("eFact_OperType")

            Dim oReportDB As New InternalBooks.CLS_ReportBAL()
            Dim oReportInfo As CLS_ReportInfo = oReportDB.GetReport(repName)

            Dim SQL_STATEMENT As String = My.Resources.CP_IMPORTVAL
            ' "<TABLENAME2>" survives the first Replace because a "2" sits where "<TABLENAME>" has
            ' ">".
            SQL_STATEMENT = SQL_STATEMENT.Replace("<TABLENAME>", BookNameHead).Replace("<TABLENAME2>", BookNameHead2)

            ' A missing report or one with Id <= 0 is treated as new and replaced with an empty
            ' info object.
            If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CLS_ReportInfo
            With oReportInfo
                .Name = repName
                .Description = "COMPROBANTES CON CARTAPORTE VAL"
                .ReportType = CLS_ReportInfo.eReportType.GENERIC
                .SQLStatement = SQL_STATEMENT
                ' This is set to True just before the save check below, so the SQL and filters are
                ' saved on every run.
                .ActualizarPorChk = True

                ' Year and month filters are numeric and have help lists; RFC is free text; the
                ' cancelled filter is text with a default of "NO".
                Dim oFilters As New List(Of CLS_ReportQuestionInfo)

                Dim oFilter1 As New CLS_ReportQuestionInfo
                oFilter1.FilterName = "@ANIO"
                oFilter1.FilterPrompt = "AÑO"
                oFilter1.FieldType = "NUMERO"
                oFilter1.CompareOperator = "="
                oFilter1.HelpId = CLS_AniosBAL.GetHelp_Anios()
                oFilters.Add(oFilter1)

                Dim oFilter2 As New CLS_ReportQuestionInfo
                oFilter2.FilterName = "@MES"
                oFilter2.FilterPrompt = "MES"
                oFilter2.FieldType = "NUMERO"
                oFilter2.CompareOperator = "="
                oFilter2.HelpId = CLS_MesesBAL.GetHelp_Meses()
                oFilters.Add(oFilter2)

                Dim oFilter3 As New CLS_ReportQuestionInfo
                oFilter3.FilterName = "@RFC"
                oFilter3.FilterPrompt = "RFC"
                oFilter3.FieldType = "TEXTO"
                oFilter3.CompareOperator = "="
                oFilters.Add(oFilter3)

                Dim oFilter4 As New CLS_ReportQuestionInfo
                oFilter4.FilterName = "@CANCELADOS"
                oFilter4.FilterPrompt = "CANCELADOS (SI/NO)"
                oFilter4.DefaultValue = "NO"
                oFilter4.FieldType = "TEXTO"
                oFilter4.CompareOperator = "="
                oFilters.Add(oFilter4)

                ' result first takes Save's return value; an existing positive .Id then overrides
                ' it. For example, a report loaded with Id 42 returns 42, while a new one with Id
                ' 0 keeps Save's return value, unless Save has set .Id on the object.
                If .ActualizarPorChk Then result = oReportDB.Save(oReportInfo, oFilters)
                If .Id > 0 Then
                    result = .Id
                End If
            End With

            Return result
        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateReporteCP_IMPORT: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Adds four buttons to the subset, each launching ImportacionCartaPorte.exe with parameters
    ''' that differ only in the third token. Each button is identified by program, section, subset
    ''' id and prompt, and is created only if FindBy finds no match, so existing buttons are never
    ''' updated.
    ''' </summary>
    Public Sub CreateOptionProcesDefaultSubset(SUBSETID As Integer)

        Dim oButtonDB As New InternalBooks.CLS_Button

        Dim oInfo As CLS_ButtonInfo
        Dim oInfoList As New List(Of CLS_ButtonInfo)
        Dim icono As String = ""
        Dim ImageId As Integer = 0

        oInfo = New CLS_ButtonInfo
        With oInfo
            .ProgramName = "Minetra"
            .ProgramSectionName = "Subconjunto"
            .IdConfiguracion = SUBSETID
            .Prompt = "Ver XML"
            ' FindBy is called while only the four identifying fields are set, before the
            ' remaining properties are filled in.
            oInfoList = oButtonDB.FindBy(oInfo)
            If (oInfoList Is Nothing OrElse oInfoList.Count <= 0) Then
                .Description = "Opcion para ver el XML del registro seleccionado."
                .ProcessType = CLS_ButtonInfo.eType.PROCEDIMIENTO
                .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.DESKTOP
                .Enabled = True
                .ExeFullPath = "ImportacionCartaPorte.exe"
                .ExeParameters = "&USR &PASS ICAV &UUID"
                ' GetResourceIcon_Path writes the icon to disk; IconPath is set only if the
                ' returned file exists, and the upload runs only when IconPath was set.
                icono = GetResourceIcon_Path("BtnVerXML")
                If (Not String.IsNullOrEmpty(icono) AndAlso File.Exists(icono)) Then
                    .IconPath = icono
                End If

                ' The value save returns, stored in ImageId, is the id passed to
                ' UploadIconImageFile together with the current user's initials.
                ImageId = oButtonDB.save(oInfo)
                If .IconPath IsNot Nothing Then oButtonDB.UploadIconImageFile(ImageId, icono, gUsuario.Iniciales)
            End If
        End With
        oInfo = New CLS_ButtonInfo
        With oInfo
            .ProgramName = "Minetra"
            .ProgramSectionName = "Subconjunto"
            .IdConfiguracion = SUBSETID
            .Prompt = "Exportar XML"
            oInfoList = oButtonDB.FindBy(oInfo)
            If (oInfoList Is Nothing OrElse oInfoList.Count <= 0) Then
                .Description = "Opcion para exportar el XML del registro seleccionado."
                .ProcessType = CLS_ButtonInfo.eType.PROCEDIMIENTO
                .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.DESKTOP
                .Enabled = True
                .ExeFullPath = "ImportacionCartaPorte.exe"
                .ExeParameters = "&USR &PASS ICAY &UUID"
                ' The same create-if-missing pattern as above applies, with the export-XML icon
                ' and parameter token.
                icono = GetResourceIcon_Path("BtnExpXML")
                If (Not String.IsNullOrEmpty(icono) AndAlso File.Exists(icono)) Then
                    .IconPath = icono
                End If

                ImageId = oButtonDB.save(oInfo)
                If .IconPath IsNot Nothing Then oButtonDB.UploadIconImageFile(ImageId, icono, gUsuario.Iniciales)
            End If
        End With
        oInfo = New CLS_ButtonInfo
        With oInfo
            .ProgramName = "Minetra"
            .ProgramSectionName = "Subconjunto"
            .IdConfiguracion = SUBSETID
            .Prompt = "Exportar PDF"
            oInfoList = oButtonDB.FindBy(oInfo)
            If (oInfoList Is Nothing OrElse oInfoList.Count <= 0) Then
                .Description = "Opcion para exportar el PDF del registro seleccionado."
                .ProcessType = CLS_ButtonInfo.eType.PROCEDIMIENTO
                .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.DESKTOP
                .Enabled = True
                .ExeFullPath = "ImportacionCartaPorte.exe"
                .ExeParameters = "&USR &PASS ICAX &UUID"
                ' The same create-if-missing pattern applies here with the PDF icon.
                icono = GetResourceIcon_Path("BtnExpPDF")


                If (Not String.IsNullOrEmpty(icono) AndAlso File.Exists(icono)) Then
                    .IconPath = icono
                End If

                ImageId = oButtonDB.save(oInfo)
                If .IconPath IsNot Nothing Then oButtonDB.UploadIconImageFile(ImageId, icono, gUsuario.Iniciales)
            End If
        End With
        oInfo = New CLS_ButtonInfo
        With oInfo
            .ProgramName = "Minetra"
            .ProgramSectionName = "Subconjunto"
            .IdConfiguracion = SUBSETID
            .Prompt = "Ver Formato"
            oInfoList = oButtonDB.FindBy(oInfo)
            If (oInfoList Is Nothing OrElse oInfoList.Count <= 0) Then
                .Description = "Opcion para ver Representacion Impresa del registro seleccionado."
                .ProcessType = CLS_ButtonInfo.eType.PROCEDIMIENTO
                .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.DESKTOP
                .Enabled = True
                .ExeFullPath = "ImportacionCartaPorte.exe"
                .ExeParameters = "&USR &PASS ICAJ &UUID"
                ' The same create-if-missing pattern applies here with the report-view icon.
                icono = GetResourceIcon_Path("BtnVerRPT")


                If (Not String.IsNullOrEmpty(icono) AndAlso File.Exists(icono)) Then
                    .IconPath = icono
                End If

                ImageId = oButtonDB.save(oInfo)
                If .IconPath IsNot Nothing Then oButtonDB.UploadIconImageFile(ImageId, icono, gUsuario.Iniciales)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Saves the default subset grid layout from the resources, keyed by form "SUBSET", layout
    ''' "SubsetGridView" and the subset id. It is written only if that key has no layout yet, so
    ''' later edits to the resource layout do not replace a stored one.
    ''' </summary>
    Private Sub Savelayout(SubSetId As Integer)
        Dim oCLS_eControlLayout_BAL As New CLS_eControlLayout_BAL
        Dim oCLS_eControlLayout_Info = New CLS_eControlLayout_Info
        Dim oCLS_FuncionesGenerales_BAL As New CLS_FuncionesGenerales_BAL
        oCLS_eControlLayout_Info.IsDefault = True
        oCLS_eControlLayout_Info.FormName = "SUBSET"
        oCLS_eControlLayout_Info.LayoutName = "SubsetGridView"
        oCLS_eControlLayout_Info.LayoutXml = My.Resources.LayoutSubset_CPImpCartaPorteVAL
        oCLS_eControlLayout_Info.ExtraKey = SubSetId
        If Not oCLS_FuncionesGenerales_BAL.LayoutExists(oCLS_eControlLayout_Info.FormName, oCLS_eControlLayout_Info.LayoutName, oCLS_eControlLayout_Info.ExtraKey) Then
            oCLS_eControlLayout_BAL.SaveDefaultLayout(oCLS_eControlLayout_Info)
        End If
    End Sub

    ''' <summary>
    ''' Writes the icon image for a button key as a PNG under ImpCPTmp in the process's current
    ''' directory and returns its path. The name is the key plus a 14-digit yyyyMMddHHmmss
    ''' timestamp, so each call creates a new file.
    ''' </summary>
    Private Function GetResourceIcon_Path(ByVal btn As String) As String
        Try
            Dim folderPath As String = Path.Combine(Environment.CurrentDirectory, "ImpCPTmp")
            Dim filename As String = String.Format("{0}_{1}.PNG", btn, DateTime.Now.ToString("yyyyMMddHHmmss"))
            Dim fullFileName As String = Path.Combine(folderPath, filename)

            ' The folder is created on first use; CreateDirectory also builds any missing parent
            ' folders.
            If Not Directory.Exists(folderPath) Then
                Directory.CreateDirectory(folderPath)
            End If

            ' An unrecognized key writes no file but still returns the path; the callers'
            ' File.Exists check then leaves the button without an icon.
            Select Case btn
                Case "BtnVerRPT"
                    My.Resources.Documents_Search.Save(fullFileName)
                Case "BtnVerXML"
                    My.Resources.XML_Data_2.Save(fullFileName)
                Case "BtnExpXML"
                    My.Resources.ExportXML.Save(fullFileName)
                Case "BtnExpPDF"
                    My.Resources.PDF.Save(fullFileName)
            End Select

            Return fullFileName
        Catch ex As Exception
            Throw New Exception("GetResourceIcon_Path: " & ex.Message, ex)
        End Try
    End Function
    Public Sub GetOrCreateReporteImportacionCartaPorte()
        Try
            Dim result As Integer = 0
            Dim repName As String = "ImportacionCartaPorteVAL"

            Dim oReportDB As New CLS_ReportBAL()
            Dim oReportInfo As CLS_ReportInfo = oReportDB.GetReport(repName)

            Dim SQL_STATEMENT As String = "select 1"

            If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CLS_ReportInfo
            With oReportInfo
                .Name = repName
                .Description = "Representacion Impresa"
                .ReportType = CLS_ReportInfo.eReportType.GENERIC
                .SQLStatement = SQL_STATEMENT

                Dim oFilters As New List(Of CLS_ReportQuestionInfo)

                Dim oFilter1 As New CLS_ReportQuestionInfo
                oFilter1.FilterName = "@gMaestraIds"
                oFilter1.FilterPrompt = "Num_Doc"
                oFilter1.FieldType = "NUMERO"
                oFilter1.CompareOperator = "="
                oFilters.Add(oFilter1)

                ' result stays 0 if neither the save nor an existing positive Id sets it, and that
                ' 0 is then used as the attachment's IdSec.
                If .ActualizarPorChk Then result = oReportDB.Save(oReportInfo, oFilters)
                If .Id > 0 Then
                    result = .Id
                End If
            End With

            ' The attachment is linked through ProgramSec "dbCONF_REPORTES" and the report id; it
            ' is saved whenever ActualizarPorChk is true, so the current resource bytes are stored
            ' with each such run.
            If oReportInfo.ActualizarPorChk Then
                Dim FileData As Byte() = My.Resources.Rpt_ComplementoCartaPorteVALV1
                Dim finfoDB As New eBook.BusinessLayer.CLS_FileAttach
                Dim finfo As New CLS_FileAttachInfo() With {
                    .ProgramSec = "dbCONF_REPORTES",
                    .IdSec = result,
                    .AttachDate = DateAndTime.Now,
                    .FileName = "Rpt_ComplementoCartaPorteVALV1.rpt",
                    .FileData = FileData
                }

                finfoDB.Save(finfo)
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, matching the other provisioning methods.
            Throw New Exception(String.Format("GetOrCreateReporteImportacionCartaPorte: {0}", ex.Message))
        End Try
    End Sub
End Class
End Namespace
