' A business-layer partial class that runs repeated import passes for a module and maps parsed
' carta porte complements into dataset rows. ImportXML checks ValidExistBook, then calls
' ProcesImport in a loop, logging each step to a per-module text file under Directorio. It keeps
' going while passes report registers, and gives up after three failed passes in total. The
' ParseToDataTable methods each fill the HeaderTable of a CLS_BookDataset: one row per complement
' for the 1.x, 2.0, 3.0 and 3.1 schemas, plus one row per location for the 1.x, 2.0 and 3.0
' schemas. Location rows link to their complement through the same id string.
Imports System.IO
Imports System.Windows.Forms
Imports CartaPorteCore.General
Imports ImportacionCartaPorteCore.EntityObjects
Imports ImportacionCartaPorteCore.General
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer


Partial Public Class CLS_ImportacionCartaPorte_BAL
#Region "PROPIEDADES"
    ''' <summary>
    ''' Created in the constructor and never replaced, so ConnectionString can always read and write
    ''' through it.
    ''' </summary>
    Protected m_ImportacionCartaPorte_DAL As DataLayer.CLS_ImportacionCartaPorte_DAL
    ''' <summary>
    ''' Holds no value of its own; it reads and writes the data layer's ConnectionString directly.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_ImportacionCartaPorte_DAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ImportacionCartaPorte_DAL.ConnectionString = value
        End Set
    End Property
    Dim bEnableEvents As Boolean = True
    ''' <summary>
    ''' When this is non-blank, ImportXML sets Directorio to a Temp folder under it. That change
    ''' stays on the instance after the call.
    ''' </summary>
    Public Property ExecutionPath As String
    Public Property callback As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
    ''' <summary>
    ''' Default working folder is Temp under the application base directory. ImportXML creates it if
    ''' it is missing and writes the Bitacora log there.
    ''' </summary>
    Public Property Directorio As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp")
#End Region
    Public Sub New()
        m_ImportacionCartaPorte_DAL = New DataLayer.CLS_ImportacionCartaPorte_DAL
    End Sub

    ''' <summary>
    ''' Runs import passes until a pass reports zero registers, returns Nothing, or three failures
    ''' have been counted. Failures are counted across the whole call and never reset, so a success
    ''' between failures does not restore retries.
    ''' </summary>
    Public Sub ImportXML(ByVal Modulo As ImportacionCartaPorteCore.General.CLS_Enumeradores.eModuleName)
        Try
            ' Starts as True but is overwritten at once by ValidExistBook, which decides whether
            ' any pass runs at all.
            Dim procesar As Boolean = True
            ' Retry budget shared by every pass. Only the catch block lowers it.
            Dim intentos As Integer = 3
            ' Collects unprocessed items across passes, so a repeat of items already seen can be
            ' told apart from new failures.
            Dim noprocesados As New List(Of String)
            If Not String.IsNullOrWhiteSpace(ExecutionPath) Then
                ' Path.Combine joins ExecutionPath and "Temp"; the log path below is built from
                ' Directorio with a literal backslash.
                Directorio = Path.Combine(ExecutionPath, "Temp")
            End If
            If Not Directory.Exists(Directorio) Then
                Directory.CreateDirectory(Directorio)
            End If
            ' If ValidExistBook returns False, the loop body never runs and nothing is logged.
            procesar = ValidExistBook(Directorio, Modulo)
            Do While procesar
                Try

                    ' AppendAllLines creates the log file if it is missing. Every pass appends to
                    ' the same Bitacora file for this module, so the file grows across runs.
                    File.AppendAllLines($"{Directorio}\Bitacora{Modulo.ToString}.txt", {"INICANDO PROCESO DE IMPORTACION"})
                    Dim Result As CLS_ImportResult_Info = ProcesImport(Modulo)

                    File.AppendAllLines($"{Directorio}\Bitacora{Modulo.ToString}.txt", {"TERMINANDO PROCESO DE IMPORTACION"})

                    If Result IsNot Nothing Then
                        File.AppendAllLines($"{Directorio}\Bitacora{Modulo.ToString}.txt", {"VALIDANDO RESULTADO"})

                        ' Turning an ERROR result into an exception sends it through the catch
                        ' below, so it uses up a retry instead of ending the loop.
                        If Result.ResultType = CLS_ImportResult_Info.eResultType.ERROR Then
                            Throw New Exception(Result.Message)
                        End If

                        ' The loop keeps going only while the last pass reported at least one
                        ' register. A pass with TotalRegisters = 0 ends the loop normally.
                        procesar = Result.TotalRegisters > 0

                        File.AppendAllLines($"{Directorio}\Bitacora{Modulo.ToString}.txt", {$"procesar: {procesar.ToString}"})

                        If Result.Unprocessed.Count > 0 Then

                            File.AppendAllLines($"{Directorio}\Bitacora{Modulo.ToString}.txt", {"EXISTE NO PROCESADOS"})

                            ' Stays True only if every item in this pass was already in
                            ' noprocesados. Any new item sets it to False.
                            Dim repetido As Boolean = True
                            For Each item In Result.Unprocessed
                                If Not noprocesados.Contains(item) Then
                                    noprocesados.Add(item)
                                    repetido = False
                                End If
                            Next
                            ' The exception is raised only when no new items appeared and every
                            ' register of the pass was unprocessed. Example: pass 1 reports Total
                            ' 2, Unprocessed {a,b}. These are new, so the loop continues. Pass 2
                            ' reports the same, so repetido is True and 2 = 2, the exception is
                            ' raised, and intentos goes from 3 to 2. Two more identical passes
                            ' bring it to 0.
                            If repetido AndAlso Result.TotalRegisters = Result.Unprocessed.Count Then
                                Throw New Exception("")
                            End If
                        End If
                    Else
                        ' A Nothing result ends the loop without touching the retry count.
                        procesar = False
                    End If
                    File.AppendAllLines($"{Directorio}\Bitacora{Modulo.ToString}.txt", {"TERMINANDO"})
                Catch ex As Exception
                    ' MessageBox.Show is modal, so the loop pauses here until the user dismisses
                    ' the message.
                    MessageBox.Show(ex.Message)
                    ' The count is logged before it is lowered, so three failures log 3, 2 and 1.
                    File.AppendAllLines($"{Directorio}\Bitacora{Modulo.ToString}.txt", {$"Reintentos restantes: {intentos} "})
                    intentos += -1
                    Threading.Thread.Sleep(10)
                End Try

                If intentos <= 0 Then
                    procesar = False
                End If
            Loop
        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace. Directory and file errors
            ' outside the loop reach the caller unchanged.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Builds one header row for a 1.x complement and appends it to the dataset passed in. The id
    ''' becomes CpGuid, which the location rows store as ParentCpGuid.
    ''' </summary>
    Private Sub ParseToDataTableComplementoCartaPorte(ByRef bdsComplementoCartaPorte As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            ' NewRow gives a detached row with the table's schema. A column name missing from that
            ' schema makes the indexer throw, and the catch wraps the error.
            Dim bdrHeader As DataRow = bdsComplementoCartaPorte.HeaderTable.NewRow
            bdrHeader.BeginEdit()
            bdrHeader("ComprobanteId") = ComprobanteId
            bdrHeader("EntradaSalidaMercancia") = CartaporteInfo.EntradaSalidaMerc
            bdrHeader("ViaEntradaSalida") = CartaporteInfo.ViaEntradaSalida
            ' If FiguraTransporte is Nothing, this raises NullReferenceException, which is wrapped
            ' by the catch. Only this version reads that element.
            bdrHeader("FiguraCveTransporte") = CartaporteInfo.FiguraTransporte.CveTransporte

            bdrHeader("UnidadPeso") = CartaporteInfo.Mercancias.UnidadPeso
            bdrHeader("Version") = CartaporteInfo.Version


            ' Stored as a Boolean: True only when TranspInternac equals the Sí member of this
            ' version's enum.
            bdrHeader("TransporteInternacional") = (CartaporteInfo.TranspInternac = CFDLib.Entities.Complementos.CartaPorte.CartaPorteTranspInternac.Sí)
            bdrHeader("TotalDistanciaRecorrida") = CartaporteInfo.TotalDistRec
            bdrHeader("PesoBrutoTotal") = CartaporteInfo.Mercancias.PesoBrutoTotal
            bdrHeader("PesoNetoTotal") = CartaporteInfo.Mercancias.PesoNetoTotal
            bdrHeader("NumTotalMercancias") = CartaporteInfo.Mercancias.NumTotalMercancias

            bdrHeader("CargoPorTasacion") = CartaporteInfo.Mercancias.CargoPorTasacion
            bdrHeader("CpGuid") = id
            ' These are separate Ifs, so when more than one transport element is present the last
            ' one wins. For example, AutotransporteFederal and TransporteAereo together store 3.
            ' If none is present, TipoTransporte keeps the column's default.
            If CartaporteInfo.Mercancias.AutotransporteFederal IsNot Nothing Then bdrHeader("TipoTransporte") = 1
            If CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then bdrHeader("TipoTransporte") = 2
            If CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing Then bdrHeader("TipoTransporte") = 3
            If CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing Then bdrHeader("TipoTransporte") = 4

            bdrHeader.EndEdit()
            ' The row joins the table only here. An exception before this point leaves the table
            ' unchanged.
            bdsComplementoCartaPorte.HeaderTable.Rows.Add(bdrHeader)
        Catch ex As Exception

            ' Only the inner message is kept; the original exception's type and stack trace are
            ' not carried over.
            Throw New Exception("ParseToDataTableComplementoCartaPorte: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same mapping for the 2.0 schema. It adds PaisOrigenDestino, drops FiguraCveTransporte, and
    ''' reads Autotransporte instead of AutotransporteFederal.
    ''' </summary>
    Private Sub ParseToDataTableComplementoCartaPorte20(ByRef bdsComplementoCartaPorte As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            Dim bdrHeader As DataRow = bdsComplementoCartaPorte.HeaderTable.NewRow
            bdrHeader.BeginEdit()
            bdrHeader("ComprobanteId") = ComprobanteId
            bdrHeader("EntradaSalidaMercancia") = CartaporteInfo.EntradaSalidaMerc
            bdrHeader("ViaEntradaSalida") = CartaporteInfo.ViaEntradaSalida
            bdrHeader("UnidadPeso") = CartaporteInfo.Mercancias.UnidadPeso
            bdrHeader("Version") = CartaporteInfo.Version
            bdrHeader("TransporteInternacional") = (CartaporteInfo.TranspInternac = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.Sí)
            bdrHeader("TotalDistanciaRecorrida") = CartaporteInfo.TotalDistRec
            bdrHeader("PesoBrutoTotal") = CartaporteInfo.Mercancias.PesoBrutoTotal
            bdrHeader("PesoNetoTotal") = CartaporteInfo.Mercancias.PesoNetoTotal
            bdrHeader("NumTotalMercancias") = CartaporteInfo.Mercancias.NumTotalMercancias
            bdrHeader("CargoPorTasacion") = CartaporteInfo.Mercancias.CargoPorTasacion
            bdrHeader("PaisOrigenDestino") = CartaporteInfo.PaisOrigenDestino
            bdrHeader("CpGuid") = id
            ' Unlike the 1.x version, the ElseIf chain means the first transport element present
            ' wins. Autotransporte together with TransporteAereo stores 1.
            If CartaporteInfo.Mercancias.Autotransporte IsNot Nothing Then
                bdrHeader("TipoTransporte") = 1
            ElseIf CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then
                bdrHeader("TipoTransporte") = 2
            ElseIf CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing Then
                bdrHeader("TipoTransporte") = 3
            ElseIf CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing Then
                bdrHeader("TipoTransporte") = 4
            End If

            bdrHeader.EndEdit()
            bdsComplementoCartaPorte.HeaderTable.Rows.Add(bdrHeader)
        Catch ex As Exception
            Throw New Exception("ParseToDataTableComplementoCartaPorte: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 3.0 mapping: the 2.0 fields plus LogisticaInversaRecoleccionDevolucion, IdCCP, RegistroISTMO
    ''' and both Polo locations. TipoTransporte uses the same first-match rule.
    ''' </summary>
    Private Sub ParseToDataTableComplementoCartaPorte30(ByRef bdsComplementoCartaPorte As CLS_BookDataset, ByVal CartaPorteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            Dim bdrHeader As DataRow = bdsComplementoCartaPorte.HeaderTable.NewRow
            bdrHeader.BeginEdit()

            bdrHeader("ComprobanteId") = ComprobanteId

            bdrHeader("PesoBrutoTotal") = CartaPorteInfo.Mercancias.PesoBrutoTotal
            bdrHeader("UnidadPeso") = CartaPorteInfo.Mercancias.UnidadPeso
            bdrHeader("PesoNetoTotal") = CartaPorteInfo.Mercancias.PesoNetoTotal
            bdrHeader("NumTotalMercancias") = CartaPorteInfo.Mercancias.NumTotalMercancias
            bdrHeader("CargoPorTasacion") = CartaPorteInfo.Mercancias.CargoPorTasacion
            ' Copied as the library object exposes it, with no conversion. The column type must
            ' accept that value.
            bdrHeader("LogisticaInversaRecoleccionDevolucion") = CartaPorteInfo.Mercancias.LogisticaInversaRecoleccionDevolucion
            bdrHeader("Version") = CartaPorteInfo.Version
            bdrHeader("TransporteInternacional") = (CartaPorteInfo.TranspInternac = CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTranspInternac.Sí)
            bdrHeader("EntradaSalidaMercancia") = CartaPorteInfo.EntradaSalidaMerc
            bdrHeader("PaisOrigenDestino") = CartaPorteInfo.PaisOrigenDestino
            bdrHeader("ViaEntradaSalida") = CartaPorteInfo.ViaEntradaSalida
            bdrHeader("TotalDistanciaRecorrida") = CartaPorteInfo.TotalDistRec

            ' IdCCP is copied alongside CpGuid; the location rows link through CpGuid, not IdCCP.
            bdrHeader("IdCCP") = CartaPorteInfo.IdCCP
            bdrHeader("RegistroISTMO") = CartaPorteInfo.RegistroISTMO
            bdrHeader("UbicacionPoloOrigen") = CartaPorteInfo.UbicacionPoloOrigen
            bdrHeader("UbicacionPoloDestino") = CartaPorteInfo.UbicacionPoloDestino
            bdrHeader("CpGuid") = id
            If CartaPorteInfo.Mercancias.Autotransporte IsNot Nothing Then
                bdrHeader("TipoTransporte") = 1
            ElseIf CartaPorteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then
                bdrHeader("TipoTransporte") = 2
            ElseIf CartaPorteInfo.Mercancias.TransporteAereo IsNot Nothing Then
                bdrHeader("TipoTransporte") = 3
            ElseIf CartaPorteInfo.Mercancias.TransporteFerroviario IsNot Nothing Then
                bdrHeader("TipoTransporte") = 4
            End If

            bdrHeader.EndEdit()
            bdsComplementoCartaPorte.HeaderTable.Rows.Add(bdrHeader)
        Catch ex As Exception
            Throw New Exception("ParseToDataTableComplementoCartaPorte: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' 3.1 mapping. The fields are the same as for 3.0, read from the CartaPorte31 types, including
    ''' this version's Sí enum member.
    ''' </summary>
    Private Sub ParseToDataTableComplementoCartaPorte31(ByRef bdsComplementoCartaPorte As CLS_BookDataset, ByVal CartaPorteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            Dim bdrHeader As DataRow = bdsComplementoCartaPorte.HeaderTable.NewRow
            bdrHeader.BeginEdit()

            bdrHeader("ComprobanteId") = ComprobanteId

            bdrHeader("PesoBrutoTotal") = CartaPorteInfo.Mercancias.PesoBrutoTotal
            bdrHeader("UnidadPeso") = CartaPorteInfo.Mercancias.UnidadPeso
            bdrHeader("PesoNetoTotal") = CartaPorteInfo.Mercancias.PesoNetoTotal
            bdrHeader("NumTotalMercancias") = CartaPorteInfo.Mercancias.NumTotalMercancias
            bdrHeader("CargoPorTasacion") = CartaPorteInfo.Mercancias.CargoPorTasacion
            bdrHeader("LogisticaInversaRecoleccionDevolucion") = CartaPorteInfo.Mercancias.LogisticaInversaRecoleccionDevolucion
            bdrHeader("Version") = CartaPorteInfo.Version
            ' The comparison must use the CartaPorte31 enum, because each schema version has its
            ' own CartaPorteTranspInternac type.
            bdrHeader("TransporteInternacional") = (CartaPorteInfo.TranspInternac = CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.Sí)
            bdrHeader("EntradaSalidaMercancia") = CartaPorteInfo.EntradaSalidaMerc
            bdrHeader("PaisOrigenDestino") = CartaPorteInfo.PaisOrigenDestino
            bdrHeader("ViaEntradaSalida") = CartaPorteInfo.ViaEntradaSalida
            bdrHeader("TotalDistanciaRecorrida") = CartaPorteInfo.TotalDistRec

            bdrHeader("IdCCP") = CartaPorteInfo.IdCCP
            bdrHeader("RegistroISTMO") = CartaPorteInfo.RegistroISTMO
            bdrHeader("UbicacionPoloOrigen") = CartaPorteInfo.UbicacionPoloOrigen
            bdrHeader("UbicacionPoloDestino") = CartaPorteInfo.UbicacionPoloDestino
            bdrHeader("CpGuid") = id
            ' First match wins, as in 2.0 and 3.0. With no transport element present, the column
            ' is left unset.
            If CartaPorteInfo.Mercancias.Autotransporte IsNot Nothing Then
                bdrHeader("TipoTransporte") = 1
            ElseIf CartaPorteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then
                bdrHeader("TipoTransporte") = 2
            ElseIf CartaPorteInfo.Mercancias.TransporteAereo IsNot Nothing Then
                bdrHeader("TipoTransporte") = 3
            ElseIf CartaPorteInfo.Mercancias.TransporteFerroviario IsNot Nothing Then
                bdrHeader("TipoTransporte") = 4
            End If

            bdrHeader.EndEdit()
            bdsComplementoCartaPorte.HeaderTable.Rows.Add(bdrHeader)
        Catch ex As Exception
            Throw New Exception("ParseToDataTableComplementoCartaPorte: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row per 1.x location, linked to the header through ParentCpGuid = id. If
    ''' Ubicaciones is Nothing, no rows are added and no error is raised.
    ''' </summary>
    Private Sub ParseToDataTableCartaPorteUbicaciones(ByRef bdsCartaPorteUbicaciones As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            'Ubicaciones
            If CartaporteInfo.Ubicaciones IsNot Nothing Then

                ' The total count is needed to find the last location when setting Intermedio.
                Dim tmpCantidad As Integer = CartaporteInfo.Ubicaciones.Length
                Dim tmpCont As Integer = 0
                For Each ubi As CFDLib.Entities.Complementos.CartaPorte.CartaPorteUbicacion In CartaporteInfo.Ubicaciones
                    tmpCont += 1

                    Dim bdrHeader As DataRow = bdsCartaPorteUbicaciones.HeaderTable.NewRow
                    bdrHeader.BeginEdit()
                    bdrHeader("ParentCpGuid") = id
                    bdrHeader("ComprobanteId") = ComprobanteId
                    bdrHeader("TipoEstacion") = ubi.TipoEstacion

                    ' True only for locations strictly between the first and the last. With 3
                    ' locations, positions 1 and 3 get False and position 2 gets True. With 1 or 2
                    ' locations, none is intermediate.
                    bdrHeader("Intermedio") = If(tmpCont > 1 And tmpCont < tmpCantidad, True, False)

                    bdrHeader("DistanciaRecorrida") = ubi.DistanciaRecorrida

                    ' When Domicilio is Nothing, the address columns keep their defaults.
                    If ubi.Domicilio IsNot Nothing Then
                        bdrHeader("Pais") = ubi.Domicilio.Pais
                        bdrHeader("Calle") = ubi.Domicilio.Calle
                        bdrHeader("NumeroExterior") = ubi.Domicilio.NumeroExterior
                        bdrHeader("NumeroInterior") = ubi.Domicilio.NumeroInterior
                        bdrHeader("Colonia") = ubi.Domicilio.Colonia
                        bdrHeader("Localidad") = ubi.Domicilio.Localidad
                        bdrHeader("Referencia") = ubi.Domicilio.Referencia
                        bdrHeader("Municipio") = ubi.Domicilio.Municipio
                        bdrHeader("Estado") = ubi.Domicilio.Estado
                        bdrHeader("CodigoPostal") = ubi.Domicilio.CodigoPostal
                    End If

                    ' A 1.x location carries its data in either Origen or Destino. If both are
                    ' set, the Destino block runs second and overwrites the shared columns. If
                    ' neither is set, those columns stay unset.
                    If ubi.Origen IsNot Nothing Then

                        ' Replace removes every "OR" in the ID, not only a leading one. For
                        ' example, "OR000001" becomes "000001".
                        bdrHeader("IDUbicacion") = ubi.Origen.IDOrigen.Replace("OR", "")
                        bdrHeader("NombreEstacion") = ubi.Origen.NombreEstacion
                        ' If NavegacionTrafico is Nothing, calling ToString raises an error, which
                        ' the catch wraps.
                        bdrHeader("NavegacionTrafico") = ubi.Origen.NavegacionTrafico.ToString

                        bdrHeader("ResidenciaFiscal") = ubi.Origen.ResidenciaFiscal
                        bdrHeader("NumEstacion") = ubi.Origen.NumEstacion
                        bdrHeader("NumRegIdTrib") = ubi.Origen.NumRegIdTrib
                        bdrHeader("FechaHora") = ubi.Origen.FechaHoraSalida
                        bdrHeader("Nombre") = ubi.Origen.NombreRemitente
                        bdrHeader("RFC") = ubi.Origen.RFCRemitente
                        ' True when NumRegIdTrib holds any non-whitespace text. Blank or Nothing
                        ' gives False.
                        bdrHeader("Extranjero") = If(String.IsNullOrWhiteSpace(ubi.Origen.NumRegIdTrib), False, True)

                        ' Stores the enum member's name as-is; the 2.0 and 3.0 methods upper-case
                        ' theirs.
                        bdrHeader("TipoUbicacion") = CartaPorteCore.General.CLS_Enumeradores.eTipoUbicacion.Origen.ToString

                    End If

                    If ubi.Destino IsNot Nothing Then
                        ' Removes every "DE" in the ID. For example, "DE000002" becomes "000002".
                        bdrHeader("IDUbicacion") = ubi.Destino.IDDestino.Replace("DE", "")
                        bdrHeader("NombreEstacion") = ubi.Destino.NombreEstacion
                        bdrHeader("NavegacionTrafico") = ubi.Destino.NavegacionTrafico.ToString

                        bdrHeader("ResidenciaFiscal") = ubi.Destino.ResidenciaFiscal
                        bdrHeader("NumEstacion") = ubi.Destino.NumEstacion
                        bdrHeader("NumRegIdTrib") = ubi.Destino.NumRegIdTrib
                        ' For a destination, FechaHora holds the scheduled arrival; for an origin,
                        ' it holds the departure.
                        bdrHeader("FechaHora") = ubi.Destino.FechaHoraProgLlegada
                        bdrHeader("Nombre") = ubi.Destino.NombreDestinatario
                        bdrHeader("RFC") = ubi.Destino.RFCDestinatario
                        bdrHeader("Extranjero") = If(String.IsNullOrWhiteSpace(ubi.Destino.NumRegIdTrib), False, True)

                        bdrHeader("TipoUbicacion") = CartaPorteCore.General.CLS_Enumeradores.eTipoUbicacion.Destino.ToString

                    End If

                    bdrHeader.EndEdit()
                    bdsCartaPorteUbicaciones.HeaderTable.Rows.Add(bdrHeader)
                Next
            End If
        Catch ex As Exception
            Throw New Exception("ParseToDataTableCartaPorteUbicaciones: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 2.0 locations are flat: the origin and destination fields are shared properties on the
    ''' location. TipoUbicacion says which kind it is.
    ''' </summary>
    Private Sub ParseToDataTableCartaPorteUbicaciones20(ByRef bdsCartaPorteUbicaciones As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            'Ubicaciones

            If CartaporteInfo.Ubicaciones IsNot Nothing Then
                Dim tmpCantidad As Integer = CartaporteInfo.Ubicaciones.Length
                Dim tmpCont As Integer = 0
                For Each ubi As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion In CartaporteInfo.Ubicaciones
                    tmpCont += 1

                    Dim bdrHeader As DataRow = bdsCartaPorteUbicaciones.HeaderTable.NewRow
                    bdrHeader.BeginEdit()
                    bdrHeader("ParentCpGuid") = id
                    bdrHeader("ComprobanteId") = ComprobanteId
                    bdrHeader("TipoEstacion") = ubi.TipoEstacion

                    If ubi.Domicilio IsNot Nothing Then
                        bdrHeader("Pais") = ubi.Domicilio.Pais
                        bdrHeader("Calle") = ubi.Domicilio.Calle
                        bdrHeader("NumeroExterior") = ubi.Domicilio.NumeroExterior
                        bdrHeader("NumeroInterior") = ubi.Domicilio.NumeroInterior
                        bdrHeader("Colonia") = ubi.Domicilio.Colonia
                        bdrHeader("Localidad") = ubi.Domicilio.Localidad
                        bdrHeader("Referencia") = ubi.Domicilio.Referencia
                        bdrHeader("Municipio") = ubi.Domicilio.Municipio
                        bdrHeader("Estado") = ubi.Domicilio.Estado
                        bdrHeader("CodigoPostal") = ubi.Domicilio.CodigoPostal
                    End If

                    ' Same rule as 1.x: with 4 locations, positions 2 and 3 are intermediate.
                    bdrHeader("Intermedio") = If(tmpCont > 1 And tmpCont < tmpCantidad, True, False)

                    bdrHeader("DistanciaRecorrida") = ubi.DistanciaRecorrida

                    ' Both prefixes are stripped in order, wherever they appear. "OR101" becomes
                    ' "101" and "DE202" becomes "202". An "OR" or "DE" inside the remaining text
                    ' is also removed.
                    bdrHeader("IDUbicacion") = ubi.IDUbicacion.Replace("OR", "").Replace("DE", "")
                    bdrHeader("NombreEstacion") = ubi.NombreEstacion
                    bdrHeader("NavegacionTrafico") = ubi.NavegacionTrafico.ToString

                    bdrHeader("ResidenciaFiscal") = ubi.ResidenciaFiscal
                    bdrHeader("NumEstacion") = ubi.NumEstacion
                    bdrHeader("NumRegIdTrib") = ubi.NumRegIdTrib
                    ' One property holds departure or arrival time; TipoUbicacion tells which.
                    bdrHeader("FechaHora") = ubi.FechaHoraSalidaLlegada
                    bdrHeader("Nombre") = ubi.NombreRemitenteDestinatario
                    bdrHeader("RFC") = ubi.RFCRemitenteDestinatario
                    ' Same foreign test as 1.x: any non-whitespace NumRegIdTrib marks the row
                    ' Extranjero.
                    bdrHeader("Extranjero") = If(String.IsNullOrWhiteSpace(ubi.NumRegIdTrib), False, True)


                    ' The enum name is upper-cased before storing, so any code reading this column
                    ' sees the upper-case form for 2.0 and 3.0 rows.
                    bdrHeader("TipoUbicacion") = ubi.TipoUbicacion.ToString.ToUpper


                    bdrHeader.EndEdit()
                    bdsCartaPorteUbicaciones.HeaderTable.Rows.Add(bdrHeader)
                Next
            End If
        Catch ex As Exception
            Throw New Exception("ParseToDataTableCartaPorteUbicaciones: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' 3.0 location mapping, the same field for field as 2.0, built on the CartaPorte30 types.
    ''' </summary>
    Private Sub ParseToDataTableCartaPorteUbicaciones30(ByRef bdsCartaPorteUbicaciones As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            'Ubicaciones

            If CartaporteInfo.Ubicaciones IsNot Nothing Then
                Dim tmpCantidad As Integer = CartaporteInfo.Ubicaciones.Length
                Dim tmpCont As Integer = 0
                For Each ubi As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteUbicacion In CartaporteInfo.Ubicaciones
                    tmpCont += 1

                    Dim bdrHeader As DataRow = bdsCartaPorteUbicaciones.HeaderTable.NewRow
                    bdrHeader.BeginEdit()
                    bdrHeader("ParentCpGuid") = id
                    bdrHeader("ComprobanteId") = ComprobanteId
                    bdrHeader("TipoEstacion") = ubi.TipoEstacion

                    If ubi.Domicilio IsNot Nothing Then
                        bdrHeader("Pais") = ubi.Domicilio.Pais
                        bdrHeader("Calle") = ubi.Domicilio.Calle
                        bdrHeader("NumeroExterior") = ubi.Domicilio.NumeroExterior
                        bdrHeader("NumeroInterior") = ubi.Domicilio.NumeroInterior
                        bdrHeader("Colonia") = ubi.Domicilio.Colonia
                        bdrHeader("Localidad") = ubi.Domicilio.Localidad
                        bdrHeader("Referencia") = ubi.Domicilio.Referencia
                        bdrHeader("Municipio") = ubi.Domicilio.Municipio
                        bdrHeader("Estado") = ubi.Domicilio.Estado
                        bdrHeader("CodigoPostal") = ubi.Domicilio.CodigoPostal
                    End If

                    ' Intermedio is derived from position, not read from the document. Reordering
                    ' Ubicaciones changes which rows are flagged.
                    bdrHeader("Intermedio") = If(tmpCont > 1 And tmpCont < tmpCantidad, True, False)

                    bdrHeader("DistanciaRecorrida") = ubi.DistanciaRecorrida

                    ' The same two-step prefix strip as 2.0. A Nothing IDUbicacion raises an
                    ' error, which the catch wraps.
                    bdrHeader("IDUbicacion") = ubi.IDUbicacion.Replace("OR", "").Replace("DE", "")
                    bdrHeader("NombreEstacion") = ubi.NombreEstacion
                    bdrHeader("NavegacionTrafico") = ubi.NavegacionTrafico.ToString

                    bdrHeader("ResidenciaFiscal") = ubi.ResidenciaFiscal
                    bdrHeader("NumEstacion") = ubi.NumEstacion
                    bdrHeader("NumRegIdTrib") = ubi.NumRegIdTrib
                    bdrHeader("FechaHora") = ubi.FechaHoraSalidaLlegada
                    bdrHeader("Nombre") = ubi.NombreRemitenteDestinatario
                    bdrHeader("RFC") = ubi.RFCRemitenteDestinatario
                    bdrHeader("Extranjero") = If(String.IsNullOrWhiteSpace(ubi.NumRegIdTrib), False, True)


                    ' Upper-cased like the 2.0 version, so the two produce the same stored form.
                    bdrHeader("TipoUbicacion") = ubi.TipoUbicacion.ToString.ToUpper


                    bdrHeader.EndEdit()
                    ' Each row is added as soon as it is built. A failure partway through leaves
                    ' the earlier locations already in the table.
                    bdsCartaPorteUbicaciones.HeaderTable.Rows.Add(bdrHeader)
                Next
            End If
        Catch ex As Exception
            ' This prefix names the 3.0 method; the 2.0 and 1.x methods share the unsuffixed
            ' prefix.
            Throw New Exception("ParseToDataTableCartaPorteUbicaciones30: " & ex.Message)
        End Try
    End Sub


End Class
