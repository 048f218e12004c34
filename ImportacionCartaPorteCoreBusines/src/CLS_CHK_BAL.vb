' Registers the import module's book structures, its menu tree, its ribbon entries and its
' background image in the host configuration database. ExecuteAssemblyBookStructure opens the
' connections, builds the base structures, then runs each of the three optional source modules
' (SAT audit, GDT, VAL) whose header table name is non-blank. If any of them ran, it calls
' ExecuteAssemblyStructure, which renames legacy rows and then looks up or creates menu and ribbon
' rows before installing the image. The lookup functions leave their scalar in the shared result
' field, and each caller tests that field right after the lookup. The Nivel, page and group fields
' carry the found or created ids down to child rows.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.Enums
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports ImportacionCartaPorteCore.DataLayer
Imports CartaPorteCore
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Public Class CLS_CHK_BAL
    Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

    Protected m_ImportacionCartaPorte_DAL As CLS_ImportacionCartaPorte_DAL

    Private bEnableEvents As Boolean = True
    ''' <summary>
    ''' Sibling modules for the three optional sources. Each one adds its own default books and runs
    ''' its own structure setup, but only when its matching book name below is non-blank.
    ''' </summary>
    Private chkAud As New CLS_AuditaNet
    Private chkGDT As New CLS_Guardata
    Private chkVAL As New CLS_ValidaNet

    Private Maestra As New CLS_MAESTRA
    ''' <summary>
    ''' Header table names for the three sources, read once from CLS_MAESTRA when the instance is
    ''' constructed. A blank or Nothing name turns off that source's books, its structure run, its
    ''' menu option and its ribbon item. A table that appears later is not seen until a new instance
    ''' is built.
    ''' </summary>
    Private AudBookName As String = Maestra.GetHeaderTableName("gMaestraSAT")
    Private GDTBookName As String = Maestra.GetHeaderTableName("gMaestra")
    Private VALBookName As String = Maestra.GetHeaderTableName("eFact_ReceivedCFD")

    ''' <summary>
    ''' Catalog book structures are registered under "CartaPorte". Menu and ribbon rows use
    ''' GetAssemblyName, which is "ImportacionCartaPorte", so the two program codes differ.
    ''' </summary>
    Private AssemblyName As String = "CartaPorte"

    ''' <summary>
    ''' Last scalar returned by VerificationName or VerificationVerifyRibbon. Callers test it right
    ''' after each lookup, so any lookup inserted between a call and its test would change which
    ''' branch runs. It is an Object, so the comparison with 0 is late-bound.
    ''' </summary>
    Private result As Object
    ''' <summary>
    ''' Menu item ids, each either found or just created, used as parent ids. Nivel0 is the root.
    ''' Nivel1 to Nivel4 hang under it, Nivel11 and Nivel12 under Nivel1, Nivel21 under Nivel2, and
    ''' Nivel31 under Nivel3.
    ''' </summary>
    Private Nivel0 As Integer
    Private Nivel1 As Integer
    Private Nivel11 As Integer
    Private Nivel12 As Integer
    Private Nivel2 As Integer
    Private Nivel21 As Integer
    Private Nivel3 As Integer
    Private Nivel31 As Integer
    Private Nivel4 As Integer
    ''' <summary>
    ''' Ribbon ids: page1 is the module page, grupoId is the Operación group and grupoId2 is the
    ''' Reportes group. Both groups are added to page1.
    ''' </summary>
    Private page1 As Integer
    Private grupoId As Integer
    Private grupoId2 As Integer

    ' ------------------------------------------------------------
    ' IMPLEMENTACION DE INTERFAZ ASSEMBLYSTRUCTURE DESDE AQUI...
    ' ------------------------------------------------------------
    Public Property ImpCartaPorte As Boolean = False

    ''' <summary>
    ''' Program code used for every menu and ribbon row written here, and the base of the ".exe"
    ''' name that EXE menu options launch.
    ''' </summary>
    Public Overrides Function GetAssemblyName() As String
        Return "ImportacionCartaPorte"
    End Function

    Public Overrides Function GetAssemblyDescription() As String
        Return "ImportacionCartaPorte"
    End Function

    Public Overrides Function GetAssemblyIcon() As Image
        Return Nothing
    End Function

    Public Overrides Function GetAssemblyUrl() As String
        Return ""
    End Function

    ''' <summary>
    ''' Builds the list in a fixed order: one block per present source, then the CFDI, CCE and carta
    ''' porte catalogs. Each source block holds that sibling's default list plus three extension
    ''' books. The catalogs are 52 entries registered under AssemblyName: 17 + 8 + 18 + 5 + 4. With
    ''' all three sources present, the list adds 9 extension books and the three sibling lists to
    ''' those 52; with none present, it is just the 52.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Dim items As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)()

        If Not String.IsNullOrWhiteSpace(AudBookName) AndAlso AudBookName IsNot Nothing Then
            items.AddRange(chkAud.GetDefaultBookStruct)
            ' The extension books take the sibling's assembly name, not this module's, so they are
            ' registered under the module that owns that source.
            items.Add(New CLS_CartaPorteDocumentacionAduaneraSAT_BAL().GetBookStructure(chkAud.GetAssemblyName))
            items.Add(New CLS_CartaPorteRegimenAduaneroCCPSAT_BAL().GetBookStructure(chkAud.GetAssemblyName))
            items.Add(New CLS_CartaPorteRemolqueCCPSAT_BAL().GetBookStructure(chkAud.GetAssemblyName))
        End If
        If Not String.IsNullOrWhiteSpace(GDTBookName) AndAlso GDTBookName IsNot Nothing Then
            items.AddRange(chkGDT.GetDefaultBookStruct)
            items.Add(New CLS_CartaPorteDocumentacionAduaneraGDT_BAL().GetBookStructure(chkGDT.GetAssemblyName))
            items.Add(New CLS_CartaPorteRegimenAduaneroCCPGDT_BAL().GetBookStructure(chkGDT.GetAssemblyName))
            items.Add(New CLS_CartaPorteRemolqueCCPGDT_BAL().GetBookStructure(chkGDT.GetAssemblyName))
        End If
        If Not String.IsNullOrWhiteSpace(VALBookName) AndAlso VALBookName IsNot Nothing Then
            items.AddRange(chkVAL.GetDefaultBookStruct)
            items.Add(New CLS_CartaPorteDocumentacionAduaneraVAL_BAL().GetBookStructure(chkVAL.GetAssemblyName))
            items.Add(New CLS_CartaPorteRegimenAduaneroCCPVAL_BAL().GetBookStructure(chkVAL.GetAssemblyName))
            items.Add(New CLS_CartaPorteRemolqueCCPVAL_BAL().GetBookStructure(chkVAL.GetAssemblyName))
        End If
        ' These catalog objects are created only so that their book structure can be read under
        ' AssemblyName below.
        Dim aduana As New CLS_CFDIAduanaBAL
        Dim claveprodserv As New CLS_CFDIClaveProdServBAL
        Dim claveunidad As New CLS_CFDIClaveUnidadBAL
        Dim codigopostal As New CLS_CFDICodigoPostalBAL
        Dim codigopostal2 As New CLS_CFDICodigoPostal2BAL
        Dim formapago As New CLS_CFDIFormaPagoBAL
        Dim impuesto As New CLS_CFDIImpuestoBAL
        Dim metodopago As New CLS_CFDIMetodoPagoBAL
        Dim moneda As New CLS_CFDIMonedaBAL
        Dim numpedimentoaduana As New CLS_CFDINumPedimentoAduanaBAL
        Dim pais As New CLS_CFDIPaisBAL
        Dim patenteaduanal As New CLS_CFDIPatenteAduanalBAL
        Dim regimenfiscal As New CLS_CFDIRegimenFiscalBAL
        Dim tipocomprobante As New CLS_CFDITipoComprobanteBAL
        Dim tipofactor As New CLS_CFDITipoFactorBAL
        Dim tiporelacion As New CLS_CFDITipoRelacionBAL
        Dim usocfdi As New CLS_CFDIUsoCfdiBAL

        Dim coloniaCCE As New CLS_CCEColoniaBAL
        Dim estadoCCE As New CLS_CCEEstadoBAL
        Dim ccIncoterm As New CLS_CCEIncotermBAL
        Dim localidad As New CLS_CCELocalidadBAL
        Dim motivoTraslado As New CLS_CCEMotivoTrasladoBAL
        Dim municipio As New CLS_CCEMunicipioBAL
        Dim UnidadAduana As New CLS_CCEUnidadAduanaBAL
        Dim fraccionarancelaria As New CLS_CCEFraccionArancelariaBAL

        items.Add(aduana.GetBookStructure(AssemblyName))
        items.Add(claveprodserv.GetBookStructure(AssemblyName))
        items.Add(claveunidad.GetBookStructure(AssemblyName))
        items.Add(codigopostal.GetBookStructure(AssemblyName))
        items.Add(codigopostal2.GetBookStructure(AssemblyName))
        items.Add(formapago.GetBookStructure(AssemblyName))
        items.Add(impuesto.GetBookStructure(AssemblyName))
        items.Add(metodopago.GetBookStructure(AssemblyName))
        items.Add(moneda.GetBookStructure(AssemblyName))
        items.Add(numpedimentoaduana.GetBookStructure(AssemblyName))
        items.Add(pais.GetBookStructure(AssemblyName))
        items.Add(patenteaduanal.GetBookStructure(AssemblyName))
        items.Add(regimenfiscal.GetBookStructure(AssemblyName))
        items.Add(tipocomprobante.GetBookStructure(AssemblyName))
        items.Add(tipofactor.GetBookStructure(AssemblyName))
        items.Add(tiporelacion.GetBookStructure(AssemblyName))
        items.Add(usocfdi.GetBookStructure(AssemblyName))

        items.Add(coloniaCCE.GetBookStructure(AssemblyName))
        items.Add(estadoCCE.GetBookStructure(AssemblyName))
        items.Add(ccIncoterm.GetBookStructure(AssemblyName))
        items.Add(localidad.GetBookStructure(AssemblyName))
        items.Add(motivoTraslado.GetBookStructure(AssemblyName))
        items.Add(municipio.GetBookStructure(AssemblyName))
        items.Add(UnidadAduana.GetBookStructure(AssemblyName))
        items.Add(fraccionarancelaria.GetBookStructure(AssemblyName))

        'Catalogos carta Porte
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveProdServCP_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveProdSTCC_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveTipoCarga_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveUnidadPeso_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ConfigAutoTransporte_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Contenedor_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ContenedorMaritimo_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CveTransporte_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_DerechosDePaso_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Estaciones_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_MaterialPeligroso_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_NumAutorizacionNaviero_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_SubTipoRem_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoCarro_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoDeServicio_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoEmbalaje_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoEstacion_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoPermiso_BAL().GetBookStructure(AssemblyName))

        'Catalogos version CCE ---- Antes en la version CCE y ahora en la 2.0
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CodigoTransporteAereo_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ConfigMaritima_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Localidad_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Municipio_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Colonia_BAL().GetBookStructure(AssemblyName))

        'Nuevos catálogos 3.0
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoDeTrafico_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ParteTransporte_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_FiguraTransporte_BAL().GetBookStructure(AssemblyName))
        items.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CartaPorteCatalogosVersiones_BAL().GetBookStructure(AssemblyName))
        Return items


    End Function

    ''' <summary>
    ''' Opens connections and a transaction, builds the base and optional book structures, then
    ''' this module's menu, ribbon and image, and commits. On an exception it rolls back.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        ' A new connection holder is created for each call, so a rollback only undoes what this
        ' call opened.
        Dim chkConnections As New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections

        Try
            chkConnections.StartConnectionsAndTransactions()
            ' Work goes ahead only if at least one public property of the holder is non-null after
            ' starting. When every property is Nothing, nothing is built or committed, yet the
            ' function still returns 1.
            If Not chkConnections.GetType.GetProperties.All(Function(z) z.GetValue(chkConnections) Is Nothing) Then

                ' The holder is placed on the shared SqlHelper before any structure work runs.
                ' Nothing in this method clears it afterwards.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = chkConnections

                MyBase.ExecuteAssemblyBookStructure()

                'MAESTRO AUDITA TAB
                If Not String.IsNullOrWhiteSpace(AudBookName) AndAlso AudBookName IsNot Nothing Then
                    chkAud.ExecuteAssemblyStructure()
                    ' ImpCartaPorte becomes True only when at least one source ran. It starts
                    ' False and is never reset here, so a later call on the same instance after
                    ' one success runs ExecuteAssemblyStructure even if no source is present then.
                    ImpCartaPorte = True
                End If
                'GUARDATA BOOK GDT
                If Not String.IsNullOrWhiteSpace(GDTBookName) AndAlso GDTBookName IsNot Nothing Then
                    chkGDT.ExecuteAssemblyStructure()
                    ImpCartaPorte = True
                End If
                'Validanet VAL
                If Not String.IsNullOrWhiteSpace(VALBookName) AndAlso VALBookName IsNot Nothing Then
                    chkVAL.ExecuteAssemblyStructure()
                    ImpCartaPorte = True
                End If
                If ImpCartaPorte Then
                    Me.ExecuteAssemblyStructure()
                End If
                ' The commit comes only after every step, so an exception in any of them reaches
                ' the rollback in the catch.
                chkConnections.CloseWithCommit()
            End If

            ' The return value is 1 both when the structures were built and when the connection
            ' check skipped all work.
            Return 1


        Catch ex As Exception
            ' Rolls back what this call's connections opened. The exception is rethrown as a
            ' plain Exception carrying just the message, so callers see neither the original
            ' type nor its stack trace.
            If chkConnections IsNot Nothing Then
                chkConnections.CloseWithRollBack()
            End If
            Throw New Exception(ex.Message)
        Finally
            ' Closes the wait form that ExecuteAssemblyStructure opens, on success and on failure
            ' alike.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing AndAlso DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.CloseWaitForm()
            End If
        End Try

    End Function

    Public Sub ExecuteAssemblyStructure()
        ' Opens the wait form with a new Form as its parent and sets its text, but never closes
        ' it. Closing is left to the Finally in ExecuteAssemblyBookStructure, so a direct call
        ' leaves the form open.
        DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New Form(), GetType(LORVAVEX.MINETRA.CoreFoundation.WaitForm1), True, True, False)
        If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
            If Not DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm()
            End If
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("ImportacionCartaPorte: Verificando estructuras...")
        End If

        ' The menu is done first, then the ribbon, then the background image.
        VerifyMenu()
        VerifyRibbon()


        InstallBackgroundImage()
    End Sub

    Private Sub VerifyMenu()
        Dim oCLSMENU As New CLS_MENU
        ' The renames run before the lookups below. Rows created earlier under the unaccented
        ' texts are then found by their accented names instead of being created again. Each rename
        ' also updates the ribbon descriptions linked to that menu option.
        UpdateMenuOptionName(GetAssemblyName, "Configuracion", "Configuración")
        UpdateMenuOptionName(GetAssemblyName, "Asistente de Configuracion", "Asistente de Configuración")
        UpdateMenuOptionName(GetAssemblyName, "Catalogos", "Catálogos")
        UpdateMenuOptionName(GetAssemblyName, "Importacion Carta Porte", "Importación Carta Porte")
        UpdateMenuOptionName(GetAssemblyName, "Carta Porte importacion", "Carta Porte importación")
        UpdateMenuOptionName(GetAssemblyName, "Configuracion Basica", "Configuración Básica")
        UpdateMenuOptionName(GetAssemblyName, "Verificacion de Tablas", "Verificación de Tablas")
        Dim oBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim oInternalSubSet As New CLS_SubSet
        ' Target file for the EXE menu options, "ImportacionCartaPorte.exe".
        Dim AssemblyNameExe As String = GetAssemblyName() & ".exe"

        Nivel0 = VerificationName(GetAssemblyName, "Carta Porte Importación")
        ' The branch reads the result field that VerificationName just set; its return value,
        ' the id of an existing item, is kept as the parent of the items below. 0 means no
        ' DBNIVMEN00 row exists for this program code and option text, so each item is created
        ' only once across runs.
        If result = 0 Then
            Nivel0 = oCLSMENU.CreateMenuItem(0, "Carta Porte Importación", "", GetAssemblyName)
        End If
        Nivel1 = VerificationName(GetAssemblyName, "Configuración")
        If result = 0 Then
            Nivel1 = oCLSMENU.CreateMenuItem(Nivel0, "Configuración", "", GetAssemblyName)
        End If
        ' Lookups match on program code and option text only, not on parent. An existing item with
        ' the same text is reused wherever it sits.
        Nivel11 = VerificationName(GetAssemblyName, "Datos de Empresa")
        If result = 0 Then
            Nivel11 = oCLSMENU.CreateMenuItem(Nivel1, "Datos de Empresa", "", GetAssemblyName)
        End If
        Nivel12 = VerificationName(GetAssemblyName, "Configuración Básica")
        If result = 0 Then
            Nivel12 = oCLSMENU.CreateMenuItem(Nivel1, "Configuración Básica", "", GetAssemblyName)
        End If
        Nivel2 = VerificationName(GetAssemblyName, "Operación")
        If result = 0 Then
            Nivel2 = oCLSMENU.CreateMenuItem(Nivel0, "Operación", "", GetAssemblyName)
        End If
        Nivel21 = VerificationName(GetAssemblyName, "Diaria")
        If result = 0 Then
            Nivel21 = oCLSMENU.CreateMenuItem(Nivel2, "Diaria", "", GetAssemblyName)
        End If
        Nivel3 = VerificationName(GetAssemblyName, "Reportes")
        If result = 0 Then
            Nivel3 = oCLSMENU.CreateMenuItem(Nivel0, "Reportes", "", GetAssemblyName)
        End If
        Nivel31 = VerificationName(GetAssemblyName, "Operativos")
        If result = 0 Then
            Nivel31 = oCLSMENU.CreateMenuItem(Nivel3, "Operativos", "", GetAssemblyName)
        End If
        Nivel4 = VerificationName(GetAssemblyName, "Procesos")
        If result = 0 Then
            Nivel4 = oCLSMENU.CreateMenuItem(Nivel0, "Procesos", "", GetAssemblyName)
        End If
        ' For leaf options the returned id is discarded and only result is tested. The options are
        ' created once, but their ids are not kept.
        VerificationName(GetAssemblyName, "Asistente de Configuración")
        If result = 0 Then
            ' The BOOK option points at the id of the "eFact_CompanyInfo" book.
            oCLSMENU.CreateMenuOption(Nivel11, "Asistente de Configuración", "", "BOOK", oBook.GetId("eFact_CompanyInfo"), Nothing, GetAssemblyUrl(), GetAssemblyName, "")
        End If
        VerificationName(GetAssemblyName, "Catálogos")
        If result = 0 Then
            ' The EXE options all launch AssemblyNameExe with the same argument string except its
            ' last token, which the exe receives on start.
            oCLSMENU.CreateMenuOption(Nivel12, "Catálogos", "", "EXE", AssemblyNameExe, "&USR &PASS ICAK", Nothing, GetAssemblyUrl(), GetAssemblyName, "")

        End If

        VerificationName(GetAssemblyName, "Importar Carta Porte")
        If result = 0 Then
            oCLSMENU.CreateMenuOption(Nivel21, "Importar Carta Porte", "", "EXE", AssemblyNameExe, "&USR &PASS ICAL", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.EmitidosBarButtonItem_ImageOptions_LargeImage, System.Drawing.Imaging.ImageFormat.Png), GetAssemblyUrl(), GetAssemblyName, "")
        End If
        ' The source check sits inside the result test. While a source is absent, no option is
        ' created and the lookup stays 0, so a later run after the source appears creates it then.
        VerificationName(GetAssemblyName, "Carta Porte Importados SAT")
        If result = 0 Then
            If Not String.IsNullOrWhiteSpace(AudBookName) AndAlso AudBookName IsNot Nothing Then
                ' The option targets a subset found by its configuration name. Its icon is stored
                ' as PNG bytes.
                oCLSMENU.CreateMenuOption(Nivel31, "Carta Porte Importados SAT", "", "SUBSET", oInternalSubSet.GetSubSetConfiguration("Subset_ImpCartaPorteSAT").Id, LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.InsertTable_32x32, System.Drawing.Imaging.ImageFormat.Png), GetAssemblyUrl(), GetAssemblyName, "")
            End If
        End If
        VerificationName(GetAssemblyName, "Carta Porte Importados GDT")
        If result = 0 Then
            If Not String.IsNullOrWhiteSpace(GDTBookName) AndAlso GDTBookName IsNot Nothing Then
                oCLSMENU.CreateMenuOption(Nivel31, "Carta Porte Importados GDT", "", "SUBSET", oInternalSubSet.GetSubSetConfiguration("Subset_ImpCartaPorteGDT").Id, LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.InsertTable_32x32, System.Drawing.Imaging.ImageFormat.Png), GetAssemblyUrl(), GetAssemblyName, "")
            End If
        End If
        VerificationName(GetAssemblyName, "Carta Porte Importados VAL")
        If result = 0 Then
            If Not String.IsNullOrWhiteSpace(VALBookName) AndAlso VALBookName IsNot Nothing Then
                oCLSMENU.CreateMenuOption(Nivel31, "Carta Porte Importados VAL", "", "SUBSET", oInternalSubSet.GetSubSetConfiguration("Subset_ImpCartaPorteVAL").Id, LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.InsertTable_32x32, System.Drawing.Imaging.ImageFormat.Png), GetAssemblyUrl(), GetAssemblyName, "")
            End If
        End If

        VerificationName(GetAssemblyName, "Verificación de Tablas")
        If result = 0 Then
            oCLSMENU.CreateMenuOption(Nivel4, "Verificación de Tablas", "", "EXE", AssemblyNameExe, "&USR &PASS CHK", Nothing, GetAssemblyUrl(), GetAssemblyName, "")
        End If
    End Sub

    Private Sub VerifyRibbon()
        Dim ribbonItems As List(Of String) = Nothing
        Dim cls_RibbonConf As New CLS_RibbonConfiguration
        'UPDATE RIBBON

        UpdateRibbonName(GetAssemblyName, "Importacion Carta Porte", "Importación Carta Porte")
        UpdateRibbonName(GetAssemblyName, "Operacion", "Operación")
        UpdateRibbonName(GetAssemblyName, "Catalogos", "Catálogos")


        ' The page is found or created. RibbonFixGroupProgramCode runs only for a newly created
        ' page.
        page1 = VerificationVerifyRibbon(GetAssemblyName, "Importación Carta Porte")
        If result = 0 Then
            page1 = cls_RibbonConf.RibbonAddPage("Importación Carta Porte", GetAssemblyName)
            cls_RibbonConf.RibbonFixGroupProgramCode(page1, GetAssemblyName)
        End If

        ' The return value is ignored, so grupoId is set only when the group is new. The "Importar
        ' Carta Porte" item is added only in that case.
        VerificationVerifyRibbon(GetAssemblyName, "Operación")
        If result = 0 Then
            grupoId = cls_RibbonConf.RibbonAddGroup(page1, 1, "Operación", GetAssemblyName)
            ribbonItems = New List(Of String)
            ribbonItems.Add("Importar Carta Porte")
            cls_RibbonConf.RibbonAddItems(grupoId, ribbonItems, GetAssemblyName)
        End If


        ' grupoId2 is kept whether found or created, because the report items below are added to
        ' it either way.
        grupoId2 = VerificationVerifyRibbon(GetAssemblyName, "Reportes")
        If result = 0 Then
            grupoId2 = cls_RibbonConf.RibbonAddGroup(page1, 1, "Reportes", GetAssemblyName)
        End If
        ' A fresh list for the report items. Each name is added only when no ribbon row with that
        ' description exists and its source book name is present.
        ribbonItems = New List(Of String)

        VerificationVerifyRibbon(GetAssemblyName, "Carta Porte Importados SAT")
        If result = 0 Then
            If Not String.IsNullOrWhiteSpace(AudBookName) AndAlso AudBookName IsNot Nothing Then
                ribbonItems.Add("Carta Porte Importados SAT")
            End If
        End If

        VerificationVerifyRibbon(GetAssemblyName, "Carta Porte Importados GDT")
        If result = 0 Then
            If Not String.IsNullOrWhiteSpace(GDTBookName) AndAlso GDTBookName IsNot Nothing Then
                ribbonItems.Add("Carta Porte Importados GDT")
            End If
        End If

        VerificationVerifyRibbon(GetAssemblyName, "Carta Porte Importados VAL")
        If result = 0 Then
            If Not String.IsNullOrWhiteSpace(VALBookName) AndAlso VALBookName IsNot Nothing Then
                ribbonItems.Add("Carta Porte Importados VAL")
            End If
        End If

        ' Items are added only when the list is non-empty. For example, with SAT and VAL present,
        ' GDT absent and no existing rows, the list holds two names and both go into grupoId2.
        If Not ribbonItems Is Nothing AndAlso ribbonItems.Count > 0 Then
            cls_RibbonConf.RibbonAddItems(grupoId2, ribbonItems, GetAssemblyName)
        End If
    End Sub

    ''' <summary>
    ''' Writes the embedded image to the process's current directory, not the exe folder, only if no
    ''' file of that name exists there. An existing file is therefore kept as it is and installed.
    ''' The function returns True whenever it completes, and errors propagate as exceptions.
    ''' </summary>
    Private Function InstallBackgroundImage() As Boolean
        'set background image
        Dim BackgroundImageName As String = "CartaPorteImage.png"
        Dim BackgroundImagePath As String = IO.Path.Combine(Environment.CurrentDirectory, BackgroundImageName)

        If Not IO.File.Exists(BackgroundImagePath) Then
            Dim byt_File As Byte()
            byt_File = LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.CartaPorteImage, System.Drawing.Imaging.ImageFormat.Png)
            LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(BackgroundImagePath, byt_File)
        End If

        If IO.File.Exists(BackgroundImagePath) Then
            Dim ClientConfig As New CLS_ClientConfiguration
            ClientConfig.InstallBackgroundImage(BackgroundImagePath)
        End If
        Return True
    End Function

#Region "Control Basico"
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a T-SQL string literal; Nothing
    ''' becomes an empty string. For example, a'b becomes a''b.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return If(value, String.Empty).Replace("'", "''")
    End Function

    Public Function VerificationVerifyRibbon(ByVal programCode As String, ByVal name As String) As Integer
        Try
            Dim sql As New StringBuilder
            sql.AppendLine("declare @ProgramCode nvarchar(50);")
            sql.AppendLine("declare @Description nvarchar(200);")
            sql.AppendLine(String.Format("set @ProgramCode = '{0}';", SqlText(programCode)))
            sql.AppendLine(String.Format("set @Description  = '{0}';", SqlText(name)))
            sql.AppendLine("declare @RecordId int;")
            sql.AppendLine("select @RecordId = id from dbRibbonConfiguration WHERE ProgramCode = @ProgramCode AND Description = @Description;")
            sql.AppendLine("SELECT ISNULL(@RecordId, 0);")
            result = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql.ToString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                Return Convert.ToInt32(result)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateMenuOptionName: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as VerificationVerifyRibbon, run against the DBNIVMEN00 menu table with its
    ''' column names. A missing row yields 0 in both result and the return value.
    ''' </summary>
    Public Function VerificationName(ByVal programCode As String, ByVal name As String) As Integer
        Try
            Dim sql As New StringBuilder
            sql.AppendLine("declare @PROGRAMCODE00 nvarchar(50);")
            sql.AppendLine("declare @OPCION00 nvarchar(200);")
            sql.AppendLine(String.Format("set @PROGRAMCODE00 = '{0}';", SqlText(programCode)))
            sql.AppendLine(String.Format("set @OPCION00 = '{0}';", SqlText(name)))
            sql.AppendLine("declare @RecordId int;")
            sql.AppendLine("select @RecordId = id from DBNIVMEN00 WHERE PROGRAMCODE00 = @PROGRAMCODE00 AND OPCION00 = @OPCION00;")
            sql.AppendLine("SELECT ISNULL(@RecordId, 0);")
            result = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql.ToString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                Return Convert.ToInt32(result)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateMenuOptionName: {0}", ex.Message))
        End Try
    End Function

    Public Function UpdateMenuOptionName(ByVal programCode As String, ByVal old_name As String, ByVal new_name As String) As Integer
        Try
            Dim sql As New StringBuilder
            sql.AppendLine("declare @PROGRAMCODE00 nvarchar(50);")
            sql.AppendLine("declare @OLD_NAME nvarchar(200);")
            sql.AppendLine("declare @NEW_NAME nvarchar(200);")
            sql.AppendLine(String.Format("set @PROGRAMCODE00 = '{0}';", SqlText(programCode)))
            sql.AppendLine(String.Format("set @OLD_NAME = '{0}';", SqlText(old_name)))
            sql.AppendLine(String.Format("set @NEW_NAME = '{0}';", SqlText(new_name)))
            sql.AppendLine("declare @ID int;")
            sql.AppendLine("set @ID = 0;")
            sql.AppendLine("SELECT top 1 @ID = ID FROM DBNIVMEN00 WHERE ID > 0 AND PROGRAMCODE00 = @PROGRAMCODE00 AND OPCION00 = @OLD_NAME;")
            sql.AppendLine("if isnull(@ID,0) > 0 begin")
            sql.AppendLine("    update DBNIVMEN00 set OPCION00 = @NEW_NAME where ID = @ID;")
            sql.AppendLine("    update DBRIBBONCONFIGURATION set [Description] = @NEW_NAME where MenuOptionId = @ID;")
            sql.AppendLine("end")

            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql.ToString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateMenuOptionName: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Renames at most one ribbon row per call, chosen by TOP 1 with no ORDER BY. Other rows that
    ''' share the old description keep it. Menu rows are left untouched.
    ''' </summary>
    Public Function UpdateRibbonName(ByVal programCode As String, ByVal old_name As String, ByVal new_name As String) As Integer
        Try
            Dim sql As New StringBuilder
            sql.AppendLine("declare @ProgramCode nvarchar(50);")
            sql.AppendLine("declare @OLD_NAME nvarchar(200);")
            sql.AppendLine("declare @NEW_NAME nvarchar(200);")
            sql.AppendLine(String.Format("set @ProgramCode = '{0}';", SqlText(programCode)))
            sql.AppendLine(String.Format("set @OLD_NAME = '{0}';", SqlText(old_name)))
            sql.AppendLine(String.Format("set @NEW_NAME = '{0}';", SqlText(new_name)))
            sql.AppendLine("declare @ID int;")
            sql.AppendLine("set @ID = 0;")
            sql.AppendLine("SELECT top 1 @ID = ID FROM dbRibbonConfiguration WHERE ID > 0 AND ProgramCode = @ProgramCode AND Description = @OLD_NAME;")
            sql.AppendLine("if isnull(@ID,0) > 0 begin")
            sql.AppendLine("    update dbRibbonConfiguration set Description = @NEW_NAME where ID = @ID;")
            sql.AppendLine("end")

            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql.ToString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateMenuOptionName: {0}", ex.Message))
        End Try
    End Function
#End Region

End Class
