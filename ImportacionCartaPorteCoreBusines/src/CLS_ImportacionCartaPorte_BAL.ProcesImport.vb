' Imports CFDI documents that carry the Carta Porte complement into a set of book datasets for one
' of three modules. The caller's module picks a family of BAL objects, and their book names and
' ids open one dataset per section of the complement. Each pending document is parsed by version
' into those datasets under a fresh GUID; a document that fails is recorded as unprocessed and its
' rows are handed to Descartar. The batch is then saved through one connection object: parent rows
' first, then child rows linked by GUID to saved num_doc values, ending in CloseWithCommit or
' CloseWithRollBack. Progress events, a per-module log file and the returned result report the
' outcome.
Imports System.IO
Imports ImportacionCartaPorteCore.EntityObjects.CLS_ImportResult_Info

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports CFDLib
Imports CFDLib.Bussines.Complementos
Imports CFDLib.Entities.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports ImportacionCartaPorteCore.EntityObjects
Imports LORVAVEX.PROCNASA.Clases
Imports ImportacionCartaPorteCore.General
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports CartaPorteCore.BusinessLayer

Partial Public Class CLS_ImportacionCartaPorte_BAL

#Region "Metodos Generales"

#Region "Master"
    ''' <summary>
    ''' Procesa los XMLs que fueron Cargados
    ''' </summary>
    Private Function ProcesImport(Modulo As General.CLS_Enumeradores.eModuleName) As CLS_ImportResult_Info
        ' The result starts as SUCCESS and only the outer Catch changes it to ERROR. Documents
        ' that fail one by one go to Unprocessed without changing ResultType, so a caller has to
        ' check both.
        Dim myResult As New CLS_ImportResult_Info
        myResult.ResultType = CLS_ImportResult_Info.eResultType.SUCCESS

        ' Module selection, fetching the pending documents, parsing and the final save all run
        ' inside this Try. Any exception that escapes, including the rethrow from the save block,
        ' becomes an ERROR result instead of reaching the caller.
        Try
            ' These are declared as the base BAL types so the rest of the method works the same
            ' for every module. The Select below gives each of the seventeen variables a
            ' module-specific subclass, and all of them must be set because their BookName is read
            ' unconditionally further down.
            Dim myCartaPorteBAL As CLS_ComplementoCartaPorte_BAL = Nothing
            Dim myUbicacionBAL As CLS_CartaPorteUbicacion_BAL = Nothing
            Dim myTransporteMaritimoBAL As CLS_CartaPorteTransporteMaritimo_BAL = Nothing
            Dim myTransporteFerroviarioBAL As CLS_CartaPorteTransporteFerroviario_BAL = Nothing
            Dim myTransporteFerroviarioCarroBAL As CLS_CartaPorteTransporteFerroviarioCarro_BAL = Nothing
            Dim myTransporteAereoBAL As CLS_CartaPorteTransporteAereo_BAL = Nothing
            Dim myPropietarioBAL As CLS_CartaPortePropietario_BAL = Nothing
            Dim myOperadorBAL As CLS_CartaPorteOperador_BAL = Nothing
            Dim myNotificadoBAL As CLS_CartaPorteNotificado_BAL = Nothing
            Dim myMercanciaBAL As CLS_CartaPorteMercancia_BAL = Nothing
            Dim myAutoTransporteFederalBAL As CLS_CartaPorteAutoTransporteFederal_BAL = Nothing
            Dim myArrendatarioBAL As CLS_CartaPorteArrendatario_BAL = Nothing
            Dim myPedimentoBAL As CLS_CartaPortePedimento_BAL = Nothing
            Dim myGuiaIdentificacionBAL As CLS_CartaPorteGuiaIdentificacion_BAL = Nothing
            Dim myDocumentacionAduaneraBAL As CLS_CartaPorteDocumentacionAduanera_BAL = Nothing
            Dim myRemolqueBAL As CLS_CartaPorteRemolqueCCP_BAL = Nothing
            Dim myRegimenAduaneroBAL As CLS_CartaPorteRegimenAduaneroCCP_BAL = Nothing

            ' Each supported module maps to its own family of subclasses, told apart by the SAT,
            ' GDT or VAL infix, and every branch assigns the same seventeen variables.
            Select Case Modulo
                Case General.CLS_Enumeradores.eModuleName.AUDITANET
                    myCartaPorteBAL = New CLS_ComplementoCartaPorteSAT_BAL
                    myUbicacionBAL = New CLS_CartaporteUbicacionSAT_BAL

                    myTransporteMaritimoBAL = New CLS_CartaPorteTransporteMaritimoSAT_BAL

                    myTransporteFerroviarioBAL = New CLS_CartaPorteTransporteFerroviarioSAT_BAL

                    myTransporteFerroviarioCarroBAL = New CLS_CartaPorteTransporteFerroviarioCarroSAT_BAL
                    myTransporteAereoBAL = New CLS_CartaPorteTransporteAereoSAT_BAL
                    myPropietarioBAL = New CLS_CartaPortePropietarioSAT_BAL
                    myOperadorBAL = New CLS_CartaPorteOperadorSAT_BAL
                    myNotificadoBAL = New CLS_CartaPorteNotificadoSAT_BAL
                    myMercanciaBAL = New CLS_CartaPorteMercanciaSAT_BAL
                    myAutoTransporteFederalBAL = New CLS_CartaPorteAutoTransporteFederalSAT_BAL
                    myArrendatarioBAL = New CLS_CartaPorteArrendatarioSAT_BAL


                    myPedimentoBAL = New CLS_CartaPortePedimentoSAT_BAL
                    myGuiaIdentificacionBAL = New CLS_CartaPorteGuiaIdentificacionSAT_BAL
                    myDocumentacionAduaneraBAL = New CLS_CartaPorteDocumentacionAduaneraSAT_BAL
                    myRemolqueBAL = New CLS_CartaPorteRemolqueCCPSAT_BAL
                    myRegimenAduaneroBAL = New CLS_CartaPorteRegimenAduaneroCCPSAT_BAL

                Case General.CLS_Enumeradores.eModuleName.GUARDATA
                    myCartaPorteBAL = New CLS_ComplementoCartaPorteGDT_BAL
                    myUbicacionBAL = New CLS_CartaporteUbicacionGDT_BAL

                    myTransporteMaritimoBAL = New CLS_CartaPorteTransporteMaritimoGDT_BAL

                    myTransporteFerroviarioBAL = New CLS_CartaPorteTransporteFerroviarioGDT_BAL

                    myTransporteFerroviarioCarroBAL = New CLS_CartaPorteTransporteFerroviarioCarroGDT_BAL
                    myTransporteAereoBAL = New CLS_CartaPorteTransporteAereoGDT_BAL
                    myPropietarioBAL = New CLS_CartaPortePropietarioGDT_BAL
                    myOperadorBAL = New CLS_CartaPorteOperadorGDT_BAL
                    myNotificadoBAL = New CLS_CartaPorteNotificadoGDT_BAL
                    myMercanciaBAL = New CLS_CartaPorteMercanciaGDT_BAL
                    myAutoTransporteFederalBAL = New CLS_CartaPorteAutoTransporteFederalGDT_BAL
                    myArrendatarioBAL = New CLS_CartaPorteArrendatarioGDT_BAL


                    myPedimentoBAL = New CLS_CartaPortePedimentoGDT_BAL
                    myGuiaIdentificacionBAL = New CLS_CartaPorteGuiaIdentificacionGDT_BAL
                    myDocumentacionAduaneraBAL = New CLS_CartaPorteDocumentacionAduaneraGDT_BAL
                    myRemolqueBAL = New CLS_CartaPorteRemolqueCCPGDT_BAL
                    myRegimenAduaneroBAL = New CLS_CartaPorteRegimenAduaneroCCPGDT_BAL

                Case General.CLS_Enumeradores.eModuleName.VALIDANET
                    myCartaPorteBAL = New CLS_ComplementoCartaPorteVAL_BAL
                    myUbicacionBAL = New CLS_CartaporteUbicacionVAL_BAL

                    myTransporteMaritimoBAL = New CLS_CartaPorteTransporteMaritimoVAL_BAL

                    myTransporteFerroviarioBAL = New CLS_CartaPorteTransporteFerroviarioVAL_BAL

                    myTransporteFerroviarioCarroBAL = New CLS_CartaPorteTransporteFerroviarioCarroVAL_BAL
                    myTransporteAereoBAL = New CLS_CartaPorteTransporteAereoVAL_BAL
                    myPropietarioBAL = New CLS_CartaPortePropietarioVAL_BAL
                    myOperadorBAL = New CLS_CartaPorteOperadorVAL_BAL
                    myNotificadoBAL = New CLS_CartaPorteNotificadoVAL_BAL
                    myMercanciaBAL = New CLS_CartaPorteMercanciaVAL_BAL
                    myAutoTransporteFederalBAL = New CLS_CartaPorteAutoTransporteFederalVAL_BAL
                    myArrendatarioBAL = New CLS_CartaPorteArrendatarioVAL_BAL

                    myPedimentoBAL = New CLS_CartaPortePedimentoVAL_BAL
                    myGuiaIdentificacionBAL = New CLS_CartaPorteGuiaIdentificacionVAL_BAL
                    myDocumentacionAduaneraBAL = New CLS_CartaPorteDocumentacionAduaneraVAL_BAL
                    myRemolqueBAL = New CLS_CartaPorteRemolqueCCPVAL_BAL
                    myRegimenAduaneroBAL = New CLS_CartaPorteRegimenAduaneroCCPVAL_BAL
                ' Any other module value throws here before any dataset is opened, and the outer
                ' Catch turns it into an ERROR result.
                Case Else
                    Throw New Exception("")
            End Select

            ' Stays Nothing unless the module's fetch procedure exists.
            Dim tbComprobantes As DataTable = Nothing

            ' The procedure name is built from the enum member name, so for AUDITANET the code
            ' looks for usp_GetXMLAUDITANET. Its existence is checked before the call is made.
            If SqlHelper.StoreProcedureExists("usp_GetXML" + Modulo.ToString) Then

                ' The returned table supplies the columns read per row below: CFDXML with the
                ' document text, ComprobanteId and UUID.
                tbComprobantes = SqlHelper.GetTableFromStoredProcedure("usp_GetXML" + Modulo.ToString, CONFIG.SystemConnectionString, 900)

            End If

            ' When the fetch procedure exists, its table decides between the early exit for zero
            ' rows and the per-document loop.
            If tbComprobantes IsNot Nothing Then

                ' TotalRegisters counts every fetched row, including rows that later end up in
                ' Unprocessed.
                myResult.TotalRegisters = tbComprobantes.Rows.Count

                If tbComprobantes.Rows.Count = 0 Then

                    myResult.Message = "Sin Comprobantes"

                    ' Exit Try leaves the outer Try directly. With no pending documents the method
                    ' returns SUCCESS with this message, opens no datasets and writes nothing to
                    ' the log file.
                    Exit Try
                End If

            End If

            ' One parser instance is reused for every row. GetCartaPorte receives the raw XML
            ' text, and its result replaces myCFDI_CartaPorte on each iteration.
            Dim cpLIB As New CLS_CartaPorte

            'CFDI
            Dim myCFDI_CartaPorte As New CLS_CartaPorte_Info
            Dim myCCP As New CartaPorte.CartaPorte

            ' Book ids are resolved by name once per run. Datasets built from an id use the
            ' four-argument constructor, while the complement, location, air transport,
            ' notified-party and customs-regime datasets are opened directly by book name.
            Dim CFDIBookBAL As New CLS_Book
            Dim myMercanciaBookId As Integer = CFDIBookBAL.GetId(myMercanciaBAL.BookName)
            Dim myTransporteMaritimoBookId As Integer = CFDIBookBAL.GetId(myTransporteMaritimoBAL.BookName)
            Dim myTransporteFerroviarioBookId As Integer = CFDIBookBAL.GetId(myTransporteFerroviarioBAL.BookName)
            Dim myTransporteFerroviarioCarroBookId As Integer = CFDIBookBAL.GetId(myTransporteFerroviarioCarroBAL.BookName)
            Dim myAutoTransporteFederalBookId As Integer = CFDIBookBAL.GetId(myAutoTransporteFederalBAL.BookName)
            Dim myPropietarioBookId As Integer = CFDIBookBAL.GetId(myPropietarioBAL.BookName)
            Dim myOperadorBookId As Integer = CFDIBookBAL.GetId(myOperadorBAL.BookName)
            Dim myNotificadoBookId As Integer = CFDIBookBAL.GetId(myNotificadoBAL.BookName)
            Dim myArrendatarioBookId As Integer = CFDIBookBAL.GetId(myArrendatarioBAL.BookName)

            Dim myPedimentoBookId As Integer = CFDIBookBAL.GetId(myPedimentoBAL.BookName)
            Dim myGuiaIdentificacionBookId As Integer = CFDIBookBAL.GetId(myGuiaIdentificacionBAL.BookName)
            Dim myDocumentacionAduaneraBookId As Integer = CFDIBookBAL.GetId(myDocumentacionAduaneraBAL.BookName)

            Dim myRemolqueBookId As Integer = CFDIBookBAL.GetId(myRemolqueBAL.BookName)

            ' Every dataset is opened with the same num_doc=0 filter and the instance
            ' ConnectionString, and the parse methods add rows to it for the whole batch. Nothing
            ' is written to the database until the loop over documents has finished.
            Dim myCPDataSet As New CLS_BookDataset(myCartaPorteBAL.BookName, "num_doc=0") With {.ConnectionString = ConnectionString}
            Dim myUBICACIONDataSet As New CLS_BookDataset(myUbicacionBAL.BookName, "num_doc=0") With {.ConnectionString = ConnectionString}
            Dim myTransporteMaritimoDataSet As New CLS_BookDataset(myTransporteMaritimoBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myTransporteFerroViarioDataSet As New CLS_BookDataset(myTransporteFerroviarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myTransporteFerroViarioCarroDataSet As New CLS_BookDataset(myTransporteFerroviarioCarroBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myTransporteAereoDataSet As New CLS_BookDataset(myTransporteAereoBAL.BookName, "num_doc=0") With {.ConnectionString = ConnectionString}
            Dim myTransporteFederalDataSet As New CLS_BookDataset(myAutoTransporteFederalBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myMercanciasDataSet As New CLS_BookDataset(myMercanciaBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myPropietarioDataSet As New CLS_BookDataset(myPropietarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myNotificadoDataSet As New CLS_BookDataset(myNotificadoBAL.BookName, "num_doc=0") With {.ConnectionString = ConnectionString}
            Dim myArrendatarioDataSet As New CLS_BookDataset(myArrendatarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myOperadorDataSet As New CLS_BookDataset(myOperadorBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}

            Dim myPedimentosDataSet As New CLS_BookDataset(myPedimentoBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myGuiaIdentificacionDataSet As New CLS_BookDataset(myGuiaIdentificacionBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myDocumentacionAduaneraDataSet As New CLS_BookDataset(myDocumentacionAduaneraBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myRemolqueDataSet As New CLS_BookDataset(myRemolqueBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim myRegimenesDataSet As New CLS_BookDataset(myRegimenAduaneroBAL.BookName, "num_doc=0") With {.ConnectionString = ConnectionString}

            ' The GUID columns are added only to the in-memory header tables, to tie rows together
            ' before any database key exists. Children carry ParentCpGuid and the main complement
            ' carries CpGuid; the Descartar calls and the linking Select filters search on these
            ' columns.
            myOperadorDataSet.HeaderTable.Columns.Add("ParentCpGuid")

            myPedimentosDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myGuiaIdentificacionDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myDocumentacionAduaneraDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myRemolqueDataSet.HeaderTable.Columns.Add("ParentCpGuid")


            ' CpGuid is the one GUID column on the main table. It holds the value that each of the
            ' complement's child rows stores in ParentCpGuid.
            myCPDataSet.HeaderTable.Columns.Add("CpGuid")

            myUBICACIONDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myTransporteMaritimoDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myTransporteFerroViarioDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myTransporteFerroViarioCarroDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myTransporteAereoDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myMercanciasDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myTransporteFederalDataSet.HeaderTable.Columns.Add("ParentCpGuid")

            myPropietarioDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myNotificadoDataSet.HeaderTable.Columns.Add("ParentCpGuid")
            myArrendatarioDataSet.HeaderTable.Columns.Add("ParentCpGuid")

            myRegimenesDataSet.HeaderTable.Columns.Add("ParentCpGuid")


            ' Each fetched document is handled independently, and a failure inside the inner Try
            ' affects only that document's contributions to the datasets.
            For Each cartaPorteRow As DataRow In tbComprobantes.Rows
                ' The GUID is created before the inner Try so the Catch can pass the same value to
                ' Descartar for every row this document had already added.
                Dim currentCartaPorteGuid = Guid.NewGuid.ToString

                Try
                    ' A missing complement is turned into an exception, so that row follows the
                    ' same unprocessed path as an XML parse failure.
                    myCFDI_CartaPorte = cpLIB.GetCartaPorte(cartaPorteRow.Item("CFDXML").ToString)

                    If myCFDI_CartaPorte Is Nothing Then
                        Throw New Exception("No se encontró el complemento Carta Porte")
                    End If

                    ' A document whose Version is empty adds no rows yet still counts as
                    ' processed. It is not added to Unprocessed and still fires a progress event.
                    If myCFDI_CartaPorte.Version IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(myCFDI_CartaPorte.Version) Then

                        ' This conversion runs before the version branch, so a non-numeric
                        ' ComprobanteId fails the row even though no parsing has started.
                        Dim comprobanteId = Convert.ToInt32(cartaPorteRow("ComprobanteId").ToString)

                        ' Only the four listed versions are parsed. Any other version string falls
                        ' through the Select silently, with the same outcome as an empty version.
                        Select Case myCFDI_CartaPorte.Version
                            ' Version 1.0 touches no pedimento, identification-guide,
                            ' customs-document, trailer or regime dataset, and its rail parser
                            ' fills both the rail and the rail-car datasets.
                            Case "1.0"


                                ParseToDataTableComplementoCartaPorte(myCPDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableCartaPorteUbicaciones(myUBICACIONDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)

                                ParseToDataTableTransporteMaritimo(myTransporteMaritimoDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteFerroViario(myTransporteFerroViarioDataSet, myTransporteFerroViarioCarroDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteAereo(myTransporteAereoDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteFederal(myTransporteFederalDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableMercancias(myMercanciasDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTablePropietario(myPropietarioDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableOperador(myOperadorDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableNotificado(myNotificadoDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableArrendatario(myArrendatarioDataSet, myCFDI_CartaPorte.CartaPorte10, comprobanteId, currentCartaPorteGuid)

                            ' From 2.0 on, the goods parser also receives the pedimento and
                            ' identification-guide datasets. Road transport goes through
                            ' ParseToDataTableAutoTransporte20 into the same federal dataset.
                            Case "2.0"


                                ParseToDataTableComplementoCartaPorte20(myCPDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableCartaPorteUbicaciones20(myUBICACIONDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)

                                ParseToDataTableTransporteMaritimo20(myTransporteMaritimoDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteFerroViario20(myTransporteFerroViarioDataSet, myTransporteFerroViarioCarroDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteAereo20(myTransporteAereoDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableAutoTransporte20(myTransporteFederalDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableMercancias20(myMercanciasDataSet, myPedimentosDataSet, myGuiaIdentificacionDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTablePropietario20(myPropietarioDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableOperador20(myOperadorDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableNotificado20(myNotificadoDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableArrendatario20(myArrendatarioDataSet, myCFDI_CartaPorte.CartaPorte20, comprobanteId, currentCartaPorteGuid)

                            ' In 3.0 the goods parser takes the customs-documentation dataset in
                            ' place of the pedimento one, and the maritime parser also receives
                            ' the trailer dataset.
                            Case "3.0"


                                ParseToDataTableComplementoCartaPorte30(myCPDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableCartaPorteUbicaciones30(myUBICACIONDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)

                                ParseToDataTableTransporteMaritimo30(myTransporteMaritimoDataSet, myRemolqueDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteFerroViario30(myTransporteFerroViarioDataSet, myTransporteFerroViarioCarroDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteAereo30(myTransporteAereoDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableAutoTransporte30(myTransporteFederalDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableMercancias30(myMercanciasDataSet, myDocumentacionAduaneraDataSet, myGuiaIdentificacionDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTablePropietario30(myPropietarioDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableOperador30(myOperadorDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableNotificado30(myNotificadoDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableArrendatario30(myArrendatarioDataSet, myCFDI_CartaPorte.CartaPorte30, comprobanteId, currentCartaPorteGuid)

                            Case "3.1"


                                ParseToDataTableComplementoCartaPorte31(myCPDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableCartaPorteUbicaciones31(myUBICACIONDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)

                                ParseToDataTableTransporteMaritimo31(myTransporteMaritimoDataSet, myRemolqueDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteFerroViario31(myTransporteFerroViarioDataSet, myTransporteFerroViarioCarroDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableTransporteAereo31(myTransporteAereoDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableAutoTransporte31(myTransporteFederalDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableMercancias31(myMercanciasDataSet, myDocumentacionAduaneraDataSet, myGuiaIdentificacionDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTablePropietario31(myPropietarioDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableOperador31(myOperadorDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableNotificado31(myNotificadoDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ParseToDataTableArrendatario31(myArrendatarioDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)
                                ' Only version 3.1 writes customs-regime rows, so
                                ' myRegimenesDataSet stays empty unless the batch holds at least
                                ' one 3.1 document.
                                ParseToDataTableCartaPorteRegimenAduaneroCCP31(myRegimenesDataSet, myCFDI_CartaPorte.CartaPorte31, comprobanteId, currentCartaPorteGuid)

                        End Select

                    End If

                    ' Progress fires only after a document gets through without an exception. A
                    ' caller counting PROGRESS events therefore sees successful rows plus rows
                    ' skipped for an empty or unlisted version, never failed ones.
                    If callback IsNot Nothing Then
                        Dim responseInfo As New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS"}
                        callback.FireEvent(responseInfo)
                    End If

                Catch ex As Exception
                    ' The UUID column identifies the failed document to the caller; its
                    ' ComprobanteId is not recorded.
                    myResult.Unprocessed.Add(cartaPorteRow.Item("UUID").ToString)


                    ' Descartar receives every dataset with this document's GUID and the column
                    ' that holds it: CpGuid for the main table and ParentCpGuid elsewhere. This is
                    ' needed because a parser may have added rows to several datasets before one
                    ' of them threw.
                    Descartar(myCPDataSet, currentCartaPorteGuid, "CpGuid")

                    Descartar(myUBICACIONDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myTransporteMaritimoDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myTransporteFerroViarioDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myTransporteFerroViarioCarroDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myTransporteAereoDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myTransporteFederalDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myMercanciasDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myPropietarioDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myOperadorDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myNotificadoDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myArrendatarioDataSet, currentCartaPorteGuid, "ParentCpGuid")


                    ' The nested datasets are included too, because the 2.0 and 3.x parsers write
                    ' into them alongside their parent sections.
                    Descartar(myPedimentosDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myGuiaIdentificacionDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myDocumentacionAduaneraDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myRemolqueDataSet, currentCartaPorteGuid, "ParentCpGuid")
                    Descartar(myRegimenesDataSet, currentCartaPorteGuid, "ParentCpGuid")

                End Try

            Next

            ' The save phase runs only if at least one document produced a main complement row.
            ' Otherwise no connections are started, nothing is saved and the control-table
            ' procedure is not called.
            If myCPDataSet.HeaderTable.Rows.Count > 0 Then
                Dim chkConn As New CLS_CHKConnections
                chkConn.StartConnectionsAndTransactions()
                ' The connection object is set on SqlHelper.CHKConnections before any Update.
                ' Every save from here to CloseWithCommit happens inside the Try below, which ends
                ' in commit or rollback through that same object.
                SqlHelper.CHKConnections = chkConn
                ' Linking happens inside this Try as well, so a failure while linking rolls back
                ' the saves already made, including the main complement.
                Try

                    ' Log entries go to a file named Bitacora plus the module name inside
                    ' Directorio, and AppendAllText creates it when missing. Section labels are
                    ' appended without separators, so the last label in the file shows how far the
                    ' save got.
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "INICIANDO PROCESO DE LLENADO. ")

                    ' The main complement is saved first because every child link below reads
                    ' num_doc from its saved rows. For example, a location row whose ParentCpGuid
                    ' is g1 finds the complement row with CpGuid g1 and copies its num_doc, say
                    ' 57, into CartaPorteId.
                    If myCPDataSet.HeaderTable.Rows.Count > 0 Then
                        myCPDataSet.Update()
                    End If
                    ' Rail rows are saved now, before linking, so the rail-car loop can read their
                    ' num_doc. They are saved again later, once CartaPorteId has been filled in.
                    If myTransporteFerroViarioDataSet.HeaderTable.Rows.Count > 0 Then
                        myTransporteFerroViarioDataSet.Update()
                    End If

                    ' Pedimentos, identification guides and customs documents are saved before the
                    ' goods rows, because the goods rows copy PedimentosId, GuiasIdentificacionId
                    ' and DocumentacionAduanerasId from these rows' num_doc. Trailers are saved in
                    ' the same group.
                    If myPedimentosDataSet.HeaderTable.Rows.Count > 0 Then
                        myPedimentosDataSet.Update()
                    End If
                    If myGuiaIdentificacionDataSet.HeaderTable.Rows.Count > 0 Then
                        myGuiaIdentificacionDataSet.Update()
                    End If
                    If myDocumentacionAduaneraDataSet.HeaderTable.Rows.Count > 0 Then
                        myDocumentacionAduaneraDataSet.Update()
                    End If
                    If myRemolqueDataSet.HeaderTable.Rows.Count > 0 Then
                        myRemolqueDataSet.Update()
                    End If

                    '*UBI
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "UBICACIONES")
                    ' If no complement row matches, indexing the empty array throws, and the Catch
                    ' below rolls back the whole save. The same holds for the regime, maritime and
                    ' goods loops, while the rail, air, federal, owner, operator, notified and
                    ' lessee loops leave unmatched rows unlinked.
                    For i As Integer = 0 To myUBICACIONDataSet.HeaderTable.Rows.Count - 1 Step 1
                        ' Item("parentCpGuid") reaches the ParentCpGuid column because DataRow
                        ' lookup by column name ignores case when the name is unambiguous.
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myUBICACIONDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        myUBICACIONDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        Dim conceptosCount = relationedDocuments.Length

                    Next

                    '*REGIMENES ADUANEROS
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "REGIMENESADUANEROSCCP")
                    ' Customs-regime rows are linked to the complement exactly like locations.
                    For i As Integer = 0 To myRegimenesDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myRegimenesDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        myRegimenesDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        Dim conceptosCount = relationedDocuments.Length

                    Next


                    '*TRANSPORTE MARITIMO
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "TRANSPORTEMARITIMO")
                    ' Maritime rows get only the complement link, since their trailer rows were
                    ' already saved before this loop.
                    For i As Integer = 0 To myTransporteMaritimoDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myTransporteMaritimoDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        Dim documentLength = relationedDocuments.Length

                        myTransporteMaritimoDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")

                        '*REMOLQUES
                        Dim remolquesCount = myRemolqueDataSet.HeaderTable.Select($"parentCpGuid='{myTransporteMaritimoDataSet.HeaderTable.Rows(i).Item("row_guid")}'").Length

                    Next

                    '*TRANSPORTE FERRO VIARIO
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "FerroViario")
                    ' This loop must run before the rail-car loop, which copies the CartaPorteId
                    ' set here into each car.
                    For i As Integer = 0 To myTransporteFerroViarioDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myTransporteFerroViarioDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        ' A rail row with no matching complement keeps its CartaPorteId unchanged,
                        ' and the loop moves on.
                        If relationedDocuments.Length > 0 Then

                            myTransporteFerroViarioDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        End If

                    Next

                    '*TRANSPORTE FERRO VIARIO CARRO
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "Ferro viario Carro")
                    For i As Integer = 0 To myTransporteFerroViarioCarroDataSet.HeaderTable.Rows.Count - 1 Step 1
                        ' A rail-car row's parentCpGuid holds the row_guid of its rail row rather
                        ' than a complement GUID, so the search goes against the rail table.
                        Dim relationedDocuments = myTransporteFerroViarioDataSet.HeaderTable.Select($"row_guid='{myTransporteFerroViarioCarroDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        If relationedDocuments.Length > 0 Then
                            ' Both keys come from the matched rail row: CartaPorteId as set in the
                            ' previous loop, and TransporteFerroviarioId from the num_doc read
                            ' after its early save. For example, a rail row with CartaPorteId 57
                            ' and num_doc 12 gives its cars 57 and 12.
                            myTransporteFerroViarioCarroDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("CartaPorteId")
                            myTransporteFerroViarioCarroDataSet.HeaderTable.Rows(i).Item("TransporteFerroviarioId") = relationedDocuments(0).Item("num_doc")
                        End If
                    Next

                    '*TRANSPORTE AEREO
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "Aereo")
                    For i As Integer = 0 To myTransporteAereoDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myTransporteAereoDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        If relationedDocuments.Length > 0 Then

                            myTransporteAereoDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        End If

                    Next

                    '*TRANSPORTE AUTO FEDERAL
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "Federal")
                    For i As Integer = 0 To myTransporteFederalDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myTransporteFederalDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        If relationedDocuments.Length > 0 Then

                            myTransporteFederalDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        End If

                    Next

                    '*MERCANCIAS
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "Mercancias")
                    ' Goods rows take the complement link and then up to three optional links to
                    ' nested rows that share their own row_guid. A missing nested row leaves that
                    ' key unset.
                    For i As Integer = 0 To myMercanciasDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myMercanciasDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        myMercanciasDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        'Pedimentos
                        Dim myPedimentosRows = myPedimentosDataSet.HeaderTable.Select($"row_guid='{myMercanciasDataSet.HeaderTable.Rows(i).Item("row_guid")}'")
                        ' Only the first matching row is used, even if several share the row_guid.
                        If myPedimentosRows.Length > 0 Then
                            myMercanciasDataSet.HeaderTable.Rows(i).Item("PedimentosId") = myPedimentosRows(0).Item("num_doc")
                        End If

                        'Guia Identificacion
                        Dim myGuiaIdentificacionRows = myGuiaIdentificacionDataSet.HeaderTable.Select($"row_guid='{myMercanciasDataSet.HeaderTable.Rows(i).Item("row_guid")}'")
                        If myGuiaIdentificacionRows.Length > 0 Then
                            myMercanciasDataSet.HeaderTable.Rows(i).Item("GuiasIdentificacionId") = myGuiaIdentificacionRows(0).Item("num_doc")
                        End If

                        'Doc Aduanera
                        Dim myDocumentacionAduaneraRows = myDocumentacionAduaneraDataSet.HeaderTable.Select($"row_guid='{myMercanciasDataSet.HeaderTable.Rows(i).Item("row_guid")}'")
                        If myDocumentacionAduaneraRows.Length > 0 Then
                            myMercanciasDataSet.HeaderTable.Rows(i).Item("DocumentacionAduanerasId") = myDocumentacionAduaneraRows(0).Item("num_doc")
                        End If
                    Next

                    '*PROPIETARIO
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "Propietario")
                    For i As Integer = 0 To myPropietarioDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myPropietarioDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        If relationedDocuments.Length > 0 Then

                            myPropietarioDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        End If
                    Next

                    '*OPERADOR
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "Operador")
                    For i As Integer = 0 To myOperadorDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myOperadorDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        If relationedDocuments.Length > 0 Then

                            myOperadorDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        End If

                    Next

                    '*NOTIFICADO
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "Notificado")
                    For i As Integer = 0 To myNotificadoDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myNotificadoDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        If relationedDocuments.Length > 0 Then
                            myNotificadoDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        End If
                    Next

                    '*ARRENDATARIO
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "Arrendatario")
                    For i As Integer = 0 To myArrendatarioDataSet.HeaderTable.Rows.Count - 1 Step 1
                        Dim relationedDocuments = myCPDataSet.HeaderTable.Select($"CpGuid='{myArrendatarioDataSet.HeaderTable.Rows(i).Item("parentCpGuid")}'")
                        If relationedDocuments.Length > 0 Then

                            myArrendatarioDataSet.HeaderTable.Rows(i).Item("CartaPorteId") = relationedDocuments(0).Item("num_doc")
                        End If

                    Next

                    ' From here the linked child datasets are saved, and each save is skipped when
                    ' its table is empty.
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "INICIANDO INSERCIONES")

                    ' The order follows the links. Every dataset saved here had its foreign keys
                    ' filled above, and the rail cars come after the second save of the rail rows
                    ' whose keys they copied.
                    If myUBICACIONDataSet.HeaderTable.Rows.Count > 0 Then
                        myUBICACIONDataSet.Update()
                    End If
                    If myRegimenesDataSet.HeaderTable.Rows.Count > 0 Then
                        myRegimenesDataSet.Update()
                    End If
                    If myTransporteMaritimoDataSet.HeaderTable.Rows.Count > 0 Then
                        myTransporteMaritimoDataSet.Update()
                    End If
                    ' This is the second save of the rail rows, now carrying the CartaPorteId set
                    ' in the linking loop.
                    If myTransporteFerroViarioDataSet.HeaderTable.Rows.Count > 0 Then
                        myTransporteFerroViarioDataSet.Update()
                    End If
                    If myTransporteFerroViarioCarroDataSet.HeaderTable.Rows.Count > 0 Then
                        myTransporteFerroViarioCarroDataSet.Update()
                    End If
                    If myTransporteAereoDataSet.HeaderTable.Rows.Count > 0 Then
                        myTransporteAereoDataSet.Update()
                    End If
                    If myTransporteFederalDataSet.HeaderTable.Rows.Count > 0 Then
                        myTransporteFederalDataSet.Update()
                    End If
                    If myMercanciasDataSet.HeaderTable.Rows.Count > 0 Then
                        myMercanciasDataSet.Update()
                    End If
                    If myPropietarioDataSet.HeaderTable.Rows.Count > 0 Then
                        myPropietarioDataSet.Update()
                    End If
                    If myOperadorDataSet.HeaderTable.Rows.Count > 0 Then
                        myOperadorDataSet.Update()
                    End If
                    If myNotificadoDataSet.HeaderTable.Rows.Count > 0 Then
                        myNotificadoDataSet.Update()
                    End If
                    If myArrendatarioDataSet.HeaderTable.Rows.Count > 0 Then
                        myArrendatarioDataSet.Update()
                    End If

                    ' Reached only if every save and link above succeeded; a single failure leaves
                    ' all of them to the rollback in the Catch.
                    chkConn.CloseWithCommit()
                Catch ex As Exception

                    ' The error message is logged before rolling back, so the log shows the last
                    ' section label reached followed by the message.
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", $"OCURRIO UN ERROR EN EL PROCESO DE iMPORTACION: {ex.Message}")
                    If SqlHelper.CHKConnections IsNot Nothing Then
                        chkConn.CloseWithRollBack()
                    End If
                    ' Rethrowing sends the error to the outer Catch, which returns ERROR with this
                    ' message. The summary lines at the end of the method are then never written.
                    Throw ex
                Finally

                    ' The Finally runs after either commit or rollback. The module's control-table
                    ' procedure is therefore called whenever the save phase started, even when the
                    ' batch was rolled back.
                    System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", "ACTUALIZANDO EN CONTROL iMPORTACION ")
                    ' Like the fetch, this procedure is looked up by module name first, for
                    ' example SP_UpdateImportadoControlImportacionGUARDATA, and is run on the
                    ' system connection string.
                    If SqlHelper.StoreProcedureExists("SP_UpdateImportadoControlImportacion" + Modulo.ToString) Then

                        tbComprobantes = SqlHelper.GetTableFromStoredProcedure("SP_UpdateImportadoControlImportacion" + Modulo.ToString, CONFIG.SystemConnectionString, 900)

                    End If

                End Try
            End If

            ' The summary goes on separate lines: total fetched rows, the current message and the
            ' number of unprocessed UUIDs. It is written after a committed save, and also when no
            ' main complement row was produced at all.
            System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", vbCrLf + "Registros: " + myResult.TotalRegisters.ToString)
            System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", vbCrLf + "Mensage: " + myResult.Message)
            System.IO.File.AppendAllText(Directorio & $"\Bitacora{Modulo.ToString()}.txt", vbCrLf + "No Procesados: " + myResult.Unprocessed.Count.ToString)

        Catch ex As Exception
            ' Any error reaching here, such as an unsupported module, a failure while opening
            ' datasets or a rethrown save error, replaces the SUCCESS default. Unprocessed and
            ' TotalRegisters keep whatever was gathered before the failure.
            myResult.ResultType = CLS_ImportResult_Info.eResultType.ERROR
            myResult.Message = ex.Message
        End Try

        ' A single result per run, carrying the type, the message, the total count and the
        ' unprocessed UUIDs.
        Return myResult
    End Function


#End Region

#End Region

End Class
