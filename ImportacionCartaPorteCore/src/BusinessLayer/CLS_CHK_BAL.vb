' Registers the Carta Porte import module with the host eBook framework. It reports the module's
' identity, builds the list of book structures the module needs and, during a verification run,
' creates the database structures, menu entries, ribbon items and background image. The objects
' chkAud, chkGDT and chkVAL are each included only when Maestra resolves a non-blank header table
' name for them, and that same check gates their book structures, their structure execution, their
' report menu options and their ribbon entries. ExecuteAssemblyBookStructure runs everything
' inside one set of connections with transactions, commits at the end and rolls back on any
' exception. It calls ExecuteAssemblyStructure only when ImpCartaPorte is True.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer
Friend Class CLS_CHK_BAL
    Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

    Protected m_ImportacionCartaPorte_DAL As DataLayer.CLS_ImportacionCartaPorte_DAL
    Dim bEnableEvents As Boolean = True
    ''' <summary>
    ''' These three instances are shared by GetDefaultBookStruct and ExecuteAssemblyBookStructure,
    ''' so the structures one method lists and the other executes come from the same objects.
    ''' </summary>
    Dim chkAud As New ImportacionCartaPorteCore.BusinessLayer.CLS_AuditaNet()
    Dim chkGDT As New ImportacionCartaPorteCore.BusinessLayer.CLS_Guardata()
    Dim chkVAL As New ImportacionCartaPorteCore.BusinessLayer.CLS_ValidaNet()
    Dim Maestra As New CLS_MAESTRA

    ''' <summary>
    ''' VB field initializers run in declaration order, so Maestra already exists when these three
    ''' names are resolved. They are looked up once per instance and are not refreshed afterwards. A
    ''' blank or Nothing result turns off everything tied to that name in this class.
    ''' </summary>
    Dim AudBookName As String = Maestra.GetHeaderTableName("gMaestraSAT")
    Dim GDTBookName As String = Maestra.GetHeaderTableName("gMaestra")
    Dim VALBookName As String = Maestra.GetHeaderTableName("eFact_ReceivedCFD")

    Dim AssemblyName As String = "CartaPorte"
    ''' <summary>
    ''' Starts False and becomes True during ExecuteAssemblyBookStructure when any of the three book
    ''' names is non-blank. Because the property is public, a caller can also set it beforehand to
    ''' force ExecuteAssemblyStructure to run.
    ''' </summary>
    Public Property ImpCartaPorte As Boolean = False

    Public Overrides Function GetAssemblyName() As String

        Return "ImportacionCartaPorte"

    End Function
    Public Overrides Function GetAssemblyDescription() As String

        Return "ImportacionCartaPorte"

    End Function
    Public Overrides Function GetAssemblyIcon() As System.Drawing.Image

        Return Nothing

    End Function
    Public Overrides Function GetAssemblyUrl() As String

        Return ""

    End Function
    ''' <summary>
    ''' Builds the list in a fixed order. The structures of chkAud, chkGDT and chkVAL come first,
    ''' for those whose name is present. Then come the CFDI catalogs, then the CCE catalogs, then
    ''' the CartaPorteCore catalogs, and last the catalog-versions structure. Every catalog
    ''' structure is requested under AssemblyName ("CartaPorte"), not under the
    ''' "ImportacionCartaPorte" value that GetAssemblyName returns.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        ' AUDITOR DE CFDs
        Dim l_lstResult As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)()
        ' The same non-blank test appears wherever this module is optional; for example, an empty
        ' header table name for gMaestraSAT leaves out its structures, its menu option and its
        ' ribbon item together.
        If Not String.IsNullOrWhiteSpace(AudBookName) AndAlso AudBookName IsNot Nothing Then
            l_lstResult.AddRange(chkAud.GetDefaultBookStruct)
        End If
        ' GUARDATA
        If Not String.IsNullOrWhiteSpace(GDTBookName) AndAlso GDTBookName IsNot Nothing Then
            l_lstResult.AddRange(chkGDT.GetDefaultBookStruct)
        End If
        ' VALIDA-NET
        If Not String.IsNullOrWhiteSpace(VALBookName) AndAlso VALBookName IsNot Nothing Then
            l_lstResult.AddRange(chkVAL.GetDefaultBookStruct)
        End If
        ' Each catalog object is created only to produce its structure descriptor, and one
        ' descriptor is added per object, so this part always contributes the same number of
        ' entries.
        Dim AduanaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIAduanaBAL
        Dim ClaveProdServBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIClaveProdServBAL
        Dim ClaveUnidadBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIClaveUnidadBAL
        Dim CodigoPostalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDICodigoPostalBAL
        Dim CodigoPostal2BAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDICodigoPostal2BAL
        Dim FormaPagoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIFormaPagoBAL
        Dim ImpuestoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIImpuestoBAL
        Dim MetodoPagoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMetodoPagoBAL
        Dim MonedaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMonedaBAL
        Dim NumPedimentoAduanaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDINumPedimentoAduanaBAL
        Dim PaisBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIPaisBAL
        Dim PatenteAduanalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIPatenteAduanalBAL
        Dim RegimenFiscalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIRegimenFiscalBAL
        Dim TipoComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDITipoComprobanteBAL
        Dim TipoFactorBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDITipoFactorBAL
        Dim TipoRelacionBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDITipoRelacionBAL
        Dim UsoCfdiBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIUsoCfdiBAL

        Dim ColoniaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CCEColoniaBAL
        Dim EstadoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CCEEstadoBAL
        Dim IncotermBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CCEIncotermBAL
        Dim LocalidadBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CCELocalidadBAL
        Dim MotivoTrasladoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CCEMotivoTrasladoBAL
        Dim MunicipioBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CCEMunicipioBAL
        Dim UnidadAduanaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CCEUnidadAduanaBAL
        Dim FraccionArancelariaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CCEFraccionArancelariaBAL

        l_lstResult.Add(AduanaBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(ClaveProdServBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(ClaveUnidadBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(CodigoPostalBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(CodigoPostal2BAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(FormaPagoBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(ImpuestoBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(MetodoPagoBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(MonedaBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(NumPedimentoAduanaBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(PaisBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(PatenteAduanalBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(RegimenFiscalBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(TipoComprobanteBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(TipoFactorBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(TipoRelacionBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(UsoCfdiBAL.GetBookStructure(AssemblyName))

        l_lstResult.Add(ColoniaBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(EstadoBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(IncotermBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(LocalidadBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(MotivoTrasladoBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(MunicipioBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(UnidadAduanaBAL.GetBookStructure(AssemblyName))
        l_lstResult.Add(FraccionArancelariaBAL.GetBookStructure(AssemblyName))

        ' These catalogs come from CartaPorteCore and are created inline, because no reference to
        ' them is needed after GetBookStructure returns.
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveProdServCP_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveProdSTCC_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveTipoCarga_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveUnidadPeso_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ConfigAutoTransporte_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Contenedor_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ContenedorMaritimo_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CveTransporte_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_DerechosDePaso_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Estaciones_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_MaterialPeligroso_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_NumAutorizacionNaviero_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_SubTipoRem_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoCarro_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoDeServicio_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoEmbalaje_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoEstacion_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoPermiso_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CodigoTransporteAereo_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ConfigMaritima_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Localidad_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Municipio_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Colonia_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoDeTrafico_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ParteTransporte_BAL().GetBookStructure(AssemblyName))
        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_FiguraTransporte_BAL().GetBookStructure(AssemblyName))

        l_lstResult.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CartaPorteCatalogosVersiones_BAL().GetBookStructure(AssemblyName))

        Return l_lstResult

    End Function
    ''' <summary>
    ''' Returns 1 whenever it completes, including when no connection was opened and nothing was
    ''' executed. Every failure instead reaches the caller as a new Exception that carries only the
    ''' original message.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer

        Dim l_ReturnValue As Integer = 0

        ' This object is created before the Try, so the Catch block can always roll back whatever
        ' it opened.
        Dim CHKConnections As New LORVAVEX.EVRERA.Clases.CLS_CHKConnections()

        Try

            CHKConnections.StartConnectionsAndTransactions()

            ' Reflection checks that at least one public property of the connection object is
            ' non-Nothing after startup. If every property is Nothing, the whole verification is
            ' skipped without a commit and the method still returns 1.
            If Not CHKConnections.GetType().GetProperties().All(Function(p) p.GetValue(CHKConnections) Is Nothing) Then

                ' The opened connections are assigned to the shared SqlHelper property before the
                ' base verification and the calls of the three modules run, so that all of them
                ' are reached with it set.
                LORVAVEX.EVRERA.DataAccess.SqlHelper.CHKConnections = CHKConnections

                ' CORRER AQUI LA VERIFICACION, YA SEA EL CHK O EL ESTRUDER

                MyBase.ExecuteAssemblyBookStructure()

                ' ACTUALIZACION DEL MÓDULO AUDITOR DE CFDs
                If Not String.IsNullOrWhiteSpace(AudBookName) AndAlso AudBookName IsNot Nothing Then
                    ' The order is base structures first, then chkAud, chkGDT and chkVAL, then
                    ' this module's menu and ribbon. Each module that runs marks ImpCartaPorte.
                    chkAud.ExecuteAssemblyStructure()
                    ImpCartaPorte = True
                End If
                ' GUARDATA
                If Not String.IsNullOrWhiteSpace(GDTBookName) AndAlso GDTBookName IsNot Nothing Then
                    chkGDT.ExecuteAssemblyStructure()
                    ImpCartaPorte = True
                End If
                ' VALIDA-NET
                If Not String.IsNullOrWhiteSpace(VALBookName) AndAlso VALBookName IsNot Nothing Then
                    chkVAL.ExecuteAssemblyStructure()
                    ImpCartaPorte = True
                End If

                If ImpCartaPorte Then
                    ' This shows the wait form, and the Finally block below closes it.
                    ExecuteAssemblyStructure()
                End If


                ' The commit happens only after every step succeeded. An exception from any
                ' earlier step, or from the commit itself, goes to the rollback.
                CHKConnections.CloseWithCommit()

            End If

            l_ReturnValue = 1

        Catch ex As Exception

            If CHKConnections IsNot Nothing Then
                CHKConnections.CloseWithRollBack()
            End If

            Throw New Exception(ex.Message)

        Finally

            ' This runs on success and on failure, so a wait form opened by
            ' ExecuteAssemblyStructure is not left on screen.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.CloseWaitForm()
                End If
            End If

        End Try

        Return l_ReturnValue

    End Function

    ''' <summary>
    ''' Shows a wait form, then verifies the menu before the ribbon and installs the background
    ''' image last. The ribbon lists the same captions that the menu options use, so renaming a
    ''' caption in only one of the two makes them differ.
    ''' </summary>
    Public Sub ExecuteAssemblyStructure()

        ' The wait form is attached to a new, unshown Form instance and uses the WaitForm1 type.
        DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New System.Windows.Forms.Form, GetType(LORVAVEX.MINETRA.CoreFoundation.WaitForm1), True, True, False)

        If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
            ' If the form is not yet visible, it is shown explicitly before its description is
            ' set.
            If Not DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm()
            End If
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("ImportacionCartaPorte: Verificando estructuras...")
        End If

        VerifyMenu()
        VerifyRibbon()

        InstallBackgroundImage()

    End Sub

    ''' <summary>
    ''' Builds a menu tree under the root "Carta Porte importacion". CreateMenuItem returns an
    ''' integer id, and each id becomes the parent argument of its children, so the calls must stay
    ''' in this order. The options then hang from those ids.
    ''' </summary>
    Private Sub VerifyMenu()

        Dim MENU_BAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU
        Dim BOOK_BAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim SubSet_BAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet

        ' For example, GetAssemblyName returns "ImportacionCartaPorte", so the EXE options launch
        ' "ImportacionCartaPorte.exe".
        Dim AssemblyExeName As String = Me.GetAssemblyName & ".exe"
        Dim ParentId As Integer = 0

        ' A ParentId of 0 is passed to create the root item, and the returned id replaces it.
        ParentId = MENU_BAL.CreateMenuItem(ParentId, "Carta Porte importacion", "", Me.GetAssemblyName)

        Dim SubMenuConfiguracion As Integer = MENU_BAL.CreateMenuItem(ParentId, "Configuracion", "", Me.GetAssemblyName)
        Dim ConfEmp As Integer = MENU_BAL.CreateMenuItem(SubMenuConfiguracion, "Datos de Empresa", "", Me.GetAssemblyName)
        Dim SubMenuConf As Integer = MENU_BAL.CreateMenuItem(SubMenuConfiguracion, "Configuracion Basica", "", Me.GetAssemblyName)

        Dim SubMenuOperativo As Integer = MENU_BAL.CreateMenuItem(ParentId, "Operación", "", Me.GetAssemblyName)
        Dim SubMenuOpeDiaria As Integer = MENU_BAL.CreateMenuItem(SubMenuOperativo, "Diaria", "", Me.GetAssemblyName)
        Dim SubMenuOpeMensual As Integer = MENU_BAL.CreateMenuItem(SubMenuOperativo, "Mensual", "", Me.GetAssemblyName)

        Dim SubMenuReportes As Integer = MENU_BAL.CreateMenuItem(ParentId, "Reportes", "", Me.GetAssemblyName)
        Dim SubMenuRepOperativo As Integer = MENU_BAL.CreateMenuItem(SubMenuReportes, "Operativos", "", Me.GetAssemblyName)
        Dim SubMenuRepGerencial As Integer = MENU_BAL.CreateMenuItem(SubMenuReportes, "Gerenciales", "", Me.GetAssemblyName)
        Dim SubMenuRepExclusivos As Integer = MENU_BAL.CreateMenuItem(SubMenuReportes, "Exclusivos", "", Me.GetAssemblyName)

        Dim SubMenuProcesos As Integer = MENU_BAL.CreateMenuItem(ParentId, "Procesos", "", Me.GetAssemblyName)

        ' A BOOK option points at the id of the eFact_CompanyInfo book, while EXE options pass the
        ' executable name and an argument string.
        MENU_BAL.CreateMenuOption(ConfEmp, "Asistente de Configuración", "", "BOOK", BOOK_BAL.GetId("eFact_CompanyInfo"), Nothing, Me.GetAssemblyUrl(), Me.GetAssemblyName(), "")
        MENU_BAL.CreateMenuOption(SubMenuConf, "Catalogos", "", "EXE", AssemblyExeName, "&USR &PASS ICAK", Nothing, Me.GetAssemblyUrl(), Me.GetAssemblyName(), "")

        ' Operativos
        MENU_BAL.CreateMenuOption(SubMenuOpeDiaria, "Importar Carta Porte", "", "EXE", AssemblyExeName, "&USR &PASS ICAL",
                                  LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.EmitidosBarButtonItem_ImageOptions_LargeImage, System.Drawing.Imaging.ImageFormat.Png),
                                  Me.GetAssemblyUrl(), Me.GetAssemblyName(), "")

        ' Each report option is added only when its book name is present. It points at the Id of
        ' the matching subset configuration, so that subset must exist under this exact name.
        If Not String.IsNullOrWhiteSpace(AudBookName) AndAlso AudBookName IsNot Nothing Then
            MENU_BAL.CreateMenuOption(SubMenuRepOperativo, "Carta Porte Importados SAT", "", "SUBSET", SubSet_BAL.GetSubSetConfiguration("Subset_ImpCartaPorteSAT").Id,
                                      LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.InsertTable_32x32, System.Drawing.Imaging.ImageFormat.Png),
                                      Me.GetAssemblyUrl(), Me.GetAssemblyName(), "")
        End If
        ' GUARDATA
        If Not String.IsNullOrWhiteSpace(GDTBookName) AndAlso GDTBookName IsNot Nothing Then
            MENU_BAL.CreateMenuOption(SubMenuRepOperativo, "Carta Porte Importados GDT", "", "SUBSET", SubSet_BAL.GetSubSetConfiguration("Subset_ImpCartaPorteGDT").Id,
                                      LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.InsertTable_32x32, System.Drawing.Imaging.ImageFormat.Png),
                                      Me.GetAssemblyUrl(), Me.GetAssemblyName(), "")
        End If

        ' VALIDA-NET
        If Not String.IsNullOrWhiteSpace(VALBookName) AndAlso VALBookName IsNot Nothing Then
            MENU_BAL.CreateMenuOption(SubMenuRepOperativo, "Carta Porte Importados VAL", "", "SUBSET", SubSet_BAL.GetSubSetConfiguration("Subset_ImpCartaPorteVAL").Id,
                                      LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.InsertTable_32x32, System.Drawing.Imaging.ImageFormat.Png),
                                      Me.GetAssemblyUrl(), Me.GetAssemblyName(), "")
        End If


        ' This option launches the executable with the CHK argument.
        MENU_BAL.CreateMenuOption(SubMenuProcesos, "Verificacion de Tablas", "", "EXE", AssemblyExeName, "&USR &PASS CHK", Nothing, Me.GetAssemblyUrl(), Me.GetAssemblyName(), "")

    End Sub
    ''' <summary>
    ''' Adds one ribbon page. RibbonFixGroupProgramCode is applied to that page, which then gets an
    ''' "Operación" group with one item and a "Reportes" group. Both groups are added at position 1
    ''' on the page.
    ''' </summary>
    Private Sub VerifyRibbon()

        Dim l_lstStr As List(Of String) = Nothing

        Dim RIBBON_BAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration

        Dim l_AddPage_REC As Integer = RIBBON_BAL.RibbonAddPage("Importacion Carta Porte", Me.GetAssemblyName())

        RIBBON_BAL.RibbonFixGroupProgramCode(l_AddPage_REC, Me.GetAssemblyName())

        Dim l_Op_grpRECId As Integer = RIBBON_BAL.RibbonAddGroup(l_AddPage_REC, 1, "Operación", Me.GetAssemblyName())

        l_lstStr = New List(Of String)

        l_lstStr.Add("Importar Carta Porte")

        RIBBON_BAL.RibbonAddItems(l_Op_grpRECId, l_lstStr, Me.GetAssemblyName())

        Dim l_RepRecId As Integer = RIBBON_BAL.RibbonAddGroup(l_AddPage_REC, 1, "Reportes", Me.GetAssemblyName())

        ' Reached through ExecuteAssemblyBookStructure with ImpCartaPorte still False at the
        ' start, at least one book name is non-blank, so this list ends with one to three
        ' captions. A direct call with all names blank passes an empty list.
        l_lstStr = New List(Of String)

        If Not String.IsNullOrWhiteSpace(AudBookName) AndAlso AudBookName IsNot Nothing Then
            l_lstStr.Add("Carta Porte Importados SAT")
        End If
        ' GUARDATA
        If Not String.IsNullOrWhiteSpace(GDTBookName) AndAlso GDTBookName IsNot Nothing Then
            l_lstStr.Add("Carta Porte Importados GDT")
        End If
        ' VALIDA-NET
        If Not String.IsNullOrWhiteSpace(VALBookName) AndAlso VALBookName IsNot Nothing Then
            l_lstStr.Add("Carta Porte Importados VAL")
        End If

        RIBBON_BAL.RibbonAddItems(l_RepRecId, l_lstStr, Me.GetAssemblyName())

    End Sub
    ''' <summary>
    ''' The image file lives in Environment.CurrentDirectory, so its location depends on the process
    ''' working directory. With working directory D, the path is D\CartaPorteImage.png.
    ''' </summary>
    Private Function InstallBackgroundImage() As Boolean

        Dim ImageFileName As String = "CartaPorteImage.png"
        Dim ImageFilePath As String = IO.Path.Combine(Environment.CurrentDirectory, ImageFileName)

        ' The embedded resource is written only when no file exists, so an existing file at that
        ' path is kept as it is.
        If Not IO.File.Exists(ImageFilePath) Then
            Dim l_ImageContent As Byte() = LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.CartaPorteImage, System.Drawing.Imaging.ImageFormat.Png)
            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(ImageFilePath, l_ImageContent)
        End If

        ' The check is repeated because the write above may not have produced the file. The image
        ' is registered only if the file is now there.
        If IO.File.Exists(ImageFilePath) Then
            Dim l_CLS_ClientConfiguration As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            l_CLS_ClientConfiguration.InstallBackgroundImage(ImageFilePath)
        End If

        ' Returns True in every case that returns, and ExecuteAssemblyStructure ignores the
        ' result.
        Return True

    End Function

End Class
End Namespace
