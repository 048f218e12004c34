' Supports the Carta Porte import for the AUDITANET, GUARDATA and VALIDANET modules: it checks
' that a module's books exist, counts documents still waiting for import, and runs a trial import
' of one chosen XML file. The module value drives every step, selecting book names, the control
' table and the SAT, GDT or VAL business classes whose BookName values locate the book datasets.
' The trial import parses the file into those datasets, tagging every row with a per-file GUID so
' that a failed file's rows can be removed. Results go to a Bitacora text file named after the
' module.
Imports System.Windows.Forms
Imports CFDLib.Entities.Complementos.CartaPorte
Imports LORVAVEX
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Partial Public Class CLS_ImportacionCartaPorte_BAL

#Region "Methods"

    ''' <summary>
    ''' Returns False at the first missing book, after appending one line to
    ''' rutaDirectorio\Bitacora{module}.txt; for GUARDATA with rutaDirectorio "C:\logs" the line
    ''' lands in C:\logs\BitacoraGUARDATA.txt. This method does not create the folder, so it must
    ''' already exist for the append to succeed.
    ''' </summary>
    Private Function ValidExistBook(rutaDirectorio As String, Modulo As General.CLS_Enumeradores.eModuleName) As Boolean
        Dim oBook As New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book

        Select Case Modulo
            Case General.CLS_Enumeradores.eModuleName.AUDITANET
                ' The complement book is checked before the master book, so when both are missing
                ' only the complement book is logged.
                If Not oBook.ChkifBookExists("ComplementoCartaPorteSAT") Then
                    IO.File.AppendAllLines(rutaDirectorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), {"No se encontro el book de ComplementoCartaPorteSAT."})
                    Return False
                End If

                If Not oBook.ChkifBookExists("gmaestrasat") Then
                    IO.File.AppendAllLines(rutaDirectorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), {"No se encontro el book de gmaestrasat."})
                    Return False
                End If

            Case General.CLS_Enumeradores.eModuleName.GUARDATA
                If Not oBook.ChkifBookExists("ComplementoCartaPorteGDT") Then
                    IO.File.AppendAllLines(rutaDirectorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), {"No se encontro el book de ComplementoCartaPorteGDT."})
                    Return False
                End If

                If Not oBook.ChkifBookExists("gmaestra") Then
                    IO.File.AppendAllLines(rutaDirectorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), {"No se encontro el book de gmaestra."})
                    Return False
                End If

            Case General.CLS_Enumeradores.eModuleName.VALIDANET
                If Not oBook.ChkifBookExists("ComplementoCartaPorteVAL") Then
                    IO.File.AppendAllLines(rutaDirectorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), {"No se encontro el book de ComplementoCartaPorteVAL."})
                    Return False
                End If

                If Not oBook.ChkifBookExists("eFact_ReceivedCFD") Then
                    IO.File.AppendAllLines(rutaDirectorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), {"No se encontro el book de eFact_ReceivedCFD."})
                    Return False
                End If
        End Select

        ' Any module outside the three cases skips every check and is reported as valid.
        Return True
    End Function

    ''' <summary>
    ''' Counts documents in the module's control table that are flagged as Carta Porte but not yet
    ''' imported; count(num_doc) counts only rows whose num_doc is not null.
    ''' </summary>
    Public Function getCantFaltxImport(ByVal Modulo As General.CLS_Enumeradores.eModuleName) As Integer

        Dim tabla As DataTable
        Dim tablaName As String = ""

        ' Only these three modules map to a control table name.
        Select Case Modulo
            Case General.CLS_Enumeradores.eModuleName.AUDITANET : tablaName = "ControlImportacionSAT"
            Case General.CLS_Enumeradores.eModuleName.GUARDATA : tablaName = "ControlImportacionGDT"
            Case General.CLS_Enumeradores.eModuleName.VALIDANET : tablaName = "ControlImportacionVAL"
        End Select

        ' The aggregate has no GROUP BY, so it returns a single row whose first cell holds the
        ' count.
        tabla = SqlHelper.ExecuteDatatable("select count(num_doc) from " & tablaName & " where EsCartaPorte=1 and CPImportado=0", CONFIG.SystemConnectionString)
        If tabla.Rows.Count > 0 Then
            ' The cell is returned as Object and converted to Integer implicitly.
            Return tabla.Rows(0)(0)
        Else
            Return 0
        End If


    End Function

    ''' <summary>
    ''' Trial import: the user picks one file in a dialog, the file is parsed into in-memory book
    ''' datasets, and the outcome is logged. A failure in one file only adds that file to
    ''' Unprocessed, while a failure outside the per-file loop turns the whole result into ERROR.
    ''' </summary>
    Public Function testProcesImport(Modulo As General.CLS_Enumeradores.eModuleName) As EntityObjects.CLS_ImportResult_Info

        Dim result As New EntityObjects.CLS_ImportResult_Info
        ' SUCCESS is the default and is changed only by the outer Catch, so a run where every file
        ' fails still reports SUCCESS, with those files listed in Unprocessed.
        result.ResultType = EntityObjects.CLS_ImportResult_Info.eResultType.SUCCESS

        Try

            ' Variables are typed as the CartaPorteCore base classes so that the SAT, GDT or VAL
            ' subclasses chosen below can be used through the same code.
            Dim m_ComplementoCartaPorte_BAL As CartaPorteCore.BusinessLayer.CLS_ComplementoCartaPorte_BAL = Nothing
            Dim m_CartaPorteUbicacion_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteUbicacion_BAL = Nothing
            Dim m_CartaPorteTransporteMaritimo_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteMaritimo_BAL = Nothing
            Dim m_CartaPorteTransporteFerroviario_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviario_BAL = Nothing
            Dim m_CartaPorteTransporteFerroviarioCarro_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviarioCarro_BAL = Nothing
            Dim m_CartaPorteTransporteAereo_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteAereo_BAL = Nothing
            Dim m_CartaPortePropietario_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPortePropietario_BAL = Nothing
            Dim m_CartaPorteOperador_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteOperador_BAL = Nothing
            Dim m_CartaPorteNotificado_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteNotificado_BAL = Nothing
            Dim m_CartaPorteMercancia_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteMercancia_BAL = Nothing
            Dim m_CartaPorteAutoTransporteFederal_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteAutoTransporteFederal_BAL = Nothing
            Dim m_CartaPorteArrendatario_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteArrendatario_BAL = Nothing
            Dim m_CartaPortePedimento_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPortePedimento_BAL = Nothing
            Dim m_CartaPorteGuiaIdentificacion_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteGuiaIdentificacion_BAL = Nothing
            Dim m_CartaPorteDocumentacionAduanera_BAL As CartaPorteCore.BusinessLayer.CLS_CartaPorteDocumentacionAduanera_BAL = Nothing

            ' The module decides which family of subclasses is built, and so which BookName each
            ' one supplies to the book lookups below.
            Select Case Modulo

                Case General.CLS_Enumeradores.eModuleName.AUDITANET

                    m_ComplementoCartaPorte_BAL = New CLS_ComplementoCartaPorteSAT_BAL
                    m_CartaPorteUbicacion_BAL = New CLS_CartaporteUbicacionSAT_BAL
                    m_CartaPorteTransporteMaritimo_BAL = New CLS_CartaPorteTransporteMaritimoSAT_BAL
                    m_CartaPorteTransporteFerroviario_BAL = New CLS_CartaPorteTransporteFerroviarioSAT_BAL
                    m_CartaPorteTransporteFerroviarioCarro_BAL = New CLS_CartaPorteTransporteFerroviarioCarroSAT_BAL
                    m_CartaPorteTransporteAereo_BAL = New CLS_CartaPorteTransporteAereoSAT_BAL
                    m_CartaPortePropietario_BAL = New CLS_CartaPortePropietarioSAT_BAL()
                    m_CartaPorteOperador_BAL = New CLS_CartaPorteOperadorSAT_BAL
                    m_CartaPorteNotificado_BAL = New CLS_CartaPorteNotificadoSAT_BAL
                    m_CartaPorteMercancia_BAL = New CLS_CartaPorteMercanciaSAT_BAL
                    m_CartaPorteAutoTransporteFederal_BAL = New CLS_CartaPorteAutoTransporteFederalSAT_BAL
                    m_CartaPorteArrendatario_BAL = New CLS_CartaPorteArrendatarioSAT_BAL
                    m_CartaPortePedimento_BAL = New CLS_CartaPortePedimentoSAT_BAL
                    m_CartaPorteGuiaIdentificacion_BAL = New CLS_CartaPorteGuiaIdentificacionSAT_BAL
                    m_CartaPorteDocumentacionAduanera_BAL = New CLS_CartaPorteDocumentacionAduaneraSAT_BAL

                ' The GDT classes assign GDT data layer objects in their constructors, in place of
                ' the base ones.
                Case General.CLS_Enumeradores.eModuleName.GUARDATA
                    m_ComplementoCartaPorte_BAL = New CLS_ComplementoCartaPorteGDT_BAL
                    m_CartaPorteUbicacion_BAL = New CLS_CartaporteUbicacionGDT_BAL
                    m_CartaPorteTransporteMaritimo_BAL = New CLS_CartaPorteTransporteMaritimoGDT_BAL
                    m_CartaPorteTransporteFerroviario_BAL = New CLS_CartaPorteTransporteFerroviarioGDT_BAL
                    m_CartaPorteTransporteFerroviarioCarro_BAL = New CLS_CartaPorteTransporteFerroviarioCarroGDT_BAL
                    m_CartaPorteTransporteAereo_BAL = New CLS_CartaPorteTransporteAereoGDT_BAL
                    m_CartaPortePropietario_BAL = New CLS_CartaPortePropietarioGDT_BAL
                    m_CartaPorteOperador_BAL = New CLS_CartaPorteOperadorGDT_BAL
                    m_CartaPorteNotificado_BAL = New CLS_CartaPorteNotificadoGDT_BAL
                    m_CartaPorteMercancia_BAL = New CLS_CartaPorteMercanciaGDT_BAL
                    m_CartaPorteAutoTransporteFederal_BAL = New CLS_CartaPorteAutoTransporteFederalGDT_BAL
                    m_CartaPorteArrendatario_BAL = New CLS_CartaPorteArrendatarioGDT_BAL
                    m_CartaPortePedimento_BAL = New CLS_CartaPortePedimentoGDT_BAL
                    m_CartaPorteGuiaIdentificacion_BAL = New CLS_CartaPorteGuiaIdentificacionGDT_BAL
                    m_CartaPorteDocumentacionAduanera_BAL = New CLS_CartaPorteDocumentacionAduaneraGDT_BAL

                Case General.CLS_Enumeradores.eModuleName.VALIDANET
                    m_ComplementoCartaPorte_BAL = New CLS_ComplementoCartaPorteVAL_BAL
                    m_CartaPorteUbicacion_BAL = New CLS_CartaporteUbicacionVAL_BAL
                    m_CartaPorteTransporteMaritimo_BAL = New CLS_CartaPorteTransporteMaritimoVAL_BAL
                    m_CartaPorteTransporteFerroviario_BAL = New CLS_CartaPorteTransporteFerroviarioVAL_BAL
                    m_CartaPorteTransporteFerroviarioCarro_BAL = New CLS_CartaPorteTransporteFerroviarioCarroVAL_BAL
                    m_CartaPorteTransporteAereo_BAL = New CLS_CartaPorteTransporteAereoVAL_BAL
                    m_CartaPortePropietario_BAL = New CLS_CartaPortePropietarioVAL_BAL
                    m_CartaPorteOperador_BAL = New CLS_CartaPorteOperadorVAL_BAL
                    m_CartaPorteNotificado_BAL = New CLS_CartaPorteNotificadoVAL_BAL
                    m_CartaPorteMercancia_BAL = New CLS_CartaPorteMercanciaVAL_BAL
                    m_CartaPorteAutoTransporteFederal_BAL = New CLS_CartaPorteAutoTransporteFederalVAL_BAL
                    m_CartaPorteArrendatario_BAL = New CLS_CartaPorteArrendatarioVAL_BAL
                    m_CartaPortePedimento_BAL = New CLS_CartaPortePedimentoVAL_BAL
                    m_CartaPorteGuiaIdentificacion_BAL = New CLS_CartaPorteGuiaIdentificacionVAL_BAL
                    m_CartaPorteDocumentacionAduanera_BAL = New CLS_CartaPorteDocumentacionAduaneraVAL_BAL

                ' An unsupported module throws before any book is opened, and the outer Catch
                ' turns this into an ERROR result.
                Case Else
                    Throw New Exception("")
            End Select

            ' The parser and the info objects are created once and reused for every file;
            ' oCartaPorteInfo is replaced by each parse.
            Dim oCartaPorte As New CFDLib.Bussines.Complementos.CLS_CartaPorte()
            Dim oCartaPorteInfo As New CFDLib.Entities.Complementos.CLS_CartaPorte_Info()
            Dim oComplementoCartaPorte As New CFDLib.Entities.Complementos.CartaPorte.CartaPorte()

            Dim oBook As New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' Book names are resolved to numeric ids here because several datasets below are
            ' opened by id rather than by name. AduaneraBook is resolved but no dataset is opened
            ' from it.
            Dim MercanciasBook As Integer = oBook.GetId(m_CartaPorteMercancia_BAL.BookName)
            Dim MaritimoBook As Integer = oBook.GetId(m_CartaPorteTransporteMaritimo_BAL.BookName)
            Dim FerroviarioBook As Integer = oBook.GetId(m_CartaPorteTransporteFerroviario_BAL.BookName)
            Dim FerroviarioCarroBook As Integer = oBook.GetId(m_CartaPorteTransporteFerroviarioCarro_BAL.BookName)
            Dim AutoTransporteBook As Integer = oBook.GetId(m_CartaPorteAutoTransporteFederal_BAL.BookName)
            Dim PropietarioBook As Integer = oBook.GetId(m_CartaPortePropietario_BAL.BookName)
            Dim OperadorBook As Integer = oBook.GetId(m_CartaPorteOperador_BAL.BookName)
            Dim NotificadoBook As Integer = oBook.GetId(m_CartaPorteNotificado_BAL.BookName)
            Dim ArrendatarioBook As Integer = oBook.GetId(m_CartaPorteArrendatario_BAL.BookName)
            Dim PedimentoBook As Integer = oBook.GetId(m_CartaPortePedimento_BAL.BookName)
            Dim IdentificacionBook As Integer = oBook.GetId(m_CartaPorteGuiaIdentificacion_BAL.BookName)
            Dim AduaneraBook As Integer = oBook.GetId(m_CartaPorteDocumentacionAduanera_BAL.BookName)

            ' Every dataset is opened with the filter num_doc=0 and uses this object's connection
            ' string. The complement, ubicación, air and notificado books are opened by name,
            ' while the rest are opened by id with two extra arguments.
            Dim bookComplementoCartaPorte As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(m_ComplementoCartaPorte_BAL.BookName, "num_doc=0") With {.ConnectionString = Me.ConnectionString}
            Dim bookCartaPorteUbicaciones As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(m_CartaPorteUbicacion_BAL.BookName, "num_doc=0") With {.ConnectionString = Me.ConnectionString}
            Dim bookCartaPorteTransporteMaritimo As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(MaritimoBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookCartaPorteTransporteFerroviario As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(FerroviarioBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookCartaPorteTransporteFerroviarioCarro As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(FerroviarioCarroBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookCartaPorteTransporteAereo As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(m_CartaPorteTransporteAereo_BAL.BookName, "num_doc=0") With {.ConnectionString = Me.ConnectionString}
            Dim bookCartaPorteAutoTransporteFederal As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(AutoTransporteBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookMercancias As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(MercanciasBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookPropietario As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(PropietarioBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookNotificado As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(m_CartaPorteNotificado_BAL.BookName, "num_doc=0") With {.ConnectionString = Me.ConnectionString}
            Dim bookArrendatario As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(ArrendatarioBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookOperador As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(OperadorBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookPedimento As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(PedimentoBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}
            Dim bookGuiasIdentificacion As New MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(IdentificacionBook, "num_doc=0", "", True) With {.ConnectionString = Me.ConnectionString}


            ' Each detail table gets a ParentCpGuid column, and the complement table gets CpGuid
            ' below. The column names must match the ones passed to Descartar in the Catch block,
            ' or the rows of a failed file cannot be found.
            bookOperador.HeaderTable.Columns.Add("ParentCpGuid")
            bookPedimento.HeaderTable.Columns.Add("ParentCpGuid")
            bookGuiasIdentificacion.HeaderTable.Columns.Add("ParentCpGuid")
            bookComplementoCartaPorte.HeaderTable.Columns.Add("CpGuid")
            bookCartaPorteUbicaciones.HeaderTable.Columns.Add("ParentCpGuid")
            bookCartaPorteTransporteMaritimo.HeaderTable.Columns.Add("ParentCpGuid")
            bookCartaPorteTransporteFerroviario.HeaderTable.Columns.Add("ParentCpGuid")
            bookCartaPorteTransporteFerroviarioCarro.HeaderTable.Columns.Add("ParentCpGuid")
            bookCartaPorteTransporteAereo.HeaderTable.Columns.Add("ParentCpGuid")
            bookMercancias.HeaderTable.Columns.Add("ParentCpGuid")
            bookCartaPorteAutoTransporteFederal.HeaderTable.Columns.Add("ParentCpGuid")
            bookPropietario.HeaderTable.Columns.Add("ParentCpGuid")
            bookNotificado.HeaderTable.Columns.Add("ParentCpGuid")
            bookArrendatario.HeaderTable.Columns.Add("ParentCpGuid")

            ' Only one path can be collected; if the dialog is cancelled the list stays empty, the
            ' loop is skipped, and the log is still written with zero unprocessed files.
            Dim lstFilesPaths As New List(Of String)

            Dim ofd As New OpenFileDialog
            If ofd.ShowDialog = DialogResult.OK Then
                lstFilesPaths.Add(ofd.FileName)
            End If

            For Each file As String In lstFilesPaths

                ' A fresh GUID per file is passed to every parse call, which keeps that file's
                ' rows apart from the rows of other files.
                Dim parentDocGuid As String = Guid.NewGuid.ToString

                Try
                    ' MsgBox blocks until the user closes it, so the parse waits on that
                    ' interaction.
                    Dim content As String = My.Computer.FileSystem.ReadAllText(file)
                    MsgBox(content)
                    oCartaPorteInfo = oCartaPorte.GetCartaPorte(content)

                    ' A file without a readable complement is sent to the Catch below, which marks
                    ' it unprocessed and discards any rows tagged with its GUID.
                    If oCartaPorteInfo Is Nothing Then
                        Throw New Exception("No se encontró el complemento Carta Porte")
                    End If

                    ' A blank version skips parsing without an error, so the file counts as
                    ' processed even though it added no rows.
                    If Not String.IsNullOrWhiteSpace(oCartaPorteInfo.Version) Then

                        ' The same fixed id is passed to every parse call for every file.
                        Dim ComprobanteId As Integer = 150

                        ' Only "1.0" and "2.0" are handled. For example, version "3.0" matches
                        ' neither case, so no rows are added, no exception is raised, and the file
                        ' is not listed in Unprocessed.
                        Select Case oCartaPorteInfo.Version

                            Case "1.0"
                                ParseToDataTableComplementoCartaPorte(bookComplementoCartaPorte, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableCartaPorteUbicaciones(bookCartaPorteUbicaciones, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableTransporteMaritimo(bookCartaPorteTransporteMaritimo, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableTransporteFerroViario(bookCartaPorteTransporteFerroviario, bookCartaPorteTransporteFerroviarioCarro, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableTransporteAereo(bookCartaPorteTransporteAereo, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableTransporteFederal(bookCartaPorteAutoTransporteFederal, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableMercancias(bookMercancias, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTablePropietario(bookPropietario, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableOperador(bookOperador, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableNotificado(bookNotificado, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)
                                ParseToDataTableArrendatario(bookArrendatario, oCartaPorteInfo.CartaPorte10, ComprobanteId, parentDocGuid)

                            ' The 2.0 branch calls the *20 parsers on CartaPorte20; unlike 1.0, it
                            ' also fills the pedimento and guía datasets.
                            Case "2.0"
                                ParseToDataTableComplementoCartaPorte20(bookComplementoCartaPorte, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTableCartaPorteUbicaciones20(bookCartaPorteUbicaciones, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTableTransporteMaritimo20(bookCartaPorteTransporteMaritimo, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTableTransporteFerroViario20(bookCartaPorteTransporteFerroviario, bookCartaPorteTransporteFerroviarioCarro, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTableTransporteAereo20(bookCartaPorteTransporteAereo, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTableAutoTransporte20(bookCartaPorteAutoTransporteFederal, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ' The 2.0 merchandise parser receives three datasets, so
                                ' pedimentos and identification guides are written alongside the
                                ' goods they belong to.
                                ParseToDataTableMercancias20(bookMercancias, bookPedimento, bookGuiasIdentificacion, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTablePropietario20(bookPropietario, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTableOperador20(bookOperador, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTableNotificado20(bookNotificado, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)
                                ParseToDataTableArrendatario20(bookArrendatario, oCartaPorteInfo.CartaPorte20, ComprobanteId, parentDocGuid)

                        End Select

                    End If

                    ' Progress fires once for each file that gets through parsing without an
                    ' exception; failed files raise no progress event.
                    If callback IsNot Nothing Then
                        callback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS"})
                    End If

                Catch ex As Exception
                    ' Any exception thrown while reading or parsing a file lands here and affects
                    ' only that file; the loop continues with the next one.
                    result.Unprocessed.Add(file)

                    'Eliminamos del datatable el registro que falló
                    Descartar(bookComplementoCartaPorte, parentDocGuid, "CpGuid")
                    ' The complement dataset is matched on CpGuid and every detail dataset on
                    ' ParentCpGuid, mirroring the columns added before the loop.
                    Descartar(bookCartaPorteUbicaciones, parentDocGuid, "ParentCpGuid")
                    Descartar(bookCartaPorteTransporteMaritimo, parentDocGuid, "ParentCpGuid")
                    Descartar(bookCartaPorteTransporteFerroviario, parentDocGuid, "ParentCpGuid")
                    Descartar(bookCartaPorteTransporteFerroviarioCarro, parentDocGuid, "ParentCpGuid")
                    Descartar(bookCartaPorteTransporteAereo, parentDocGuid, "ParentCpGuid")
                    Descartar(bookCartaPorteAutoTransporteFederal, parentDocGuid, "ParentCpGuid")
                    Descartar(bookMercancias, parentDocGuid, "ParentCpGuid")
                    Descartar(bookPropietario, parentDocGuid, "ParentCpGuid")
                    Descartar(bookOperador, parentDocGuid, "ParentCpGuid")
                    Descartar(bookNotificado, parentDocGuid, "ParentCpGuid")
                    Descartar(bookArrendatario, parentDocGuid, "ParentCpGuid")
                    ' Pedimento and guía rows are discarded as well, even though only the 2.0 path
                    ' writes them.
                    Descartar(bookPedimento, parentDocGuid, "ParentCpGuid")
                    Descartar(bookGuiasIdentificacion, parentDocGuid, "ParentCpGuid")
                End Try


            Next


            ' Creating the folder first lets the appends below succeed on a fresh directory; the
            ' call has no effect if the folder already exists.
            IO.Directory.CreateDirectory(Me.Directorio)
            ' Each of the three appends starts with a newline, so successive runs accumulate in
            ' the same Bitacora{module}.txt. For example, one file that failed to parse writes "No
            ' Procesados: 1".
            IO.File.AppendAllText(Me.Directorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), vbNewLine & "Registros: " & result.TotalRegisters.ToString)
            IO.File.AppendAllText(Me.Directorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), vbNewLine & "Mensage: " & result.Message)
            IO.File.AppendAllText(Me.Directorio & String.Format("\Bitacora{0}.txt", Modulo.ToString), vbNewLine & "No Procesados: " & result.Unprocessed.Count.ToString)


        Catch ex As Exception
            ' Reached when module selection, book lookup, dataset setup or logging throws. The
            ' Bitacora lines are not written in that case, because they come after the failing
            ' step inside the same Try.
            result.ResultType = EntityObjects.CLS_ImportResult_Info.eResultType.ERROR
            result.Message = ex.Message
        End Try

        ' The caller reads ResultType, Message and Unprocessed from this object to learn the
        ' outcome.
        Return result
    End Function


#End Region

End Class
