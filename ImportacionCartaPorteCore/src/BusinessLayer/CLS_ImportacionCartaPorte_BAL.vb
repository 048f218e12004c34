Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection.Assembly
Imports System.Windows.Forms
Imports CFDLib.Bussines.Promotor
Imports CFDLib.Entities.Promotor
Imports CFDLib
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports CartaPorteCore.DataLayer
Imports LORVAVEX.PROCNASA.Clases
Imports ImportacionCartaPorteCore.DataLayer
Imports CartaPorteCore
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports ImportacionCartaPorteCore.General
Imports ImportacionCartaPorteCore.General.CLS_Enumeradores
Imports ImportacionCartaPorteCore.EntityObjects


Namespace BusinessLayer
''' <summary>
''' Imports Carta Porte complements for the three modules. Each batch creates its own BAL objects
''' and datasets, so no parsed rows carry over from one batch to the next.
''' </summary>
Friend Class CLS_ImportacionCartaPorte_BAL
    ''' <summary>
    ''' The only DAL instance this class uses. Within this class it is assigned only in the
    ''' constructor, so the ConnectionString property reads and writes the same object for the whole
    ''' life of this instance. Every dataset that ProcesImport builds takes its connection string
    ''' from here.
    ''' </summary>
    Protected m_ImportacionCartaPorte_DAL As CLS_ImportacionCartaPorte_DAL
    Private bEnableEvents As Boolean = True

#Region "<Props>"


#End Region

#Region "<Public Properties>"


#Region "Propiedades Agregadas"

    ''' <summary>
    ''' The connection string is stored on the DAL rather than in this class. ProcesImport copies it
    ''' into every dataset it creates.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ' The getter goes straight to the DAL on every read. ProcesImport reads it once for
            ' each dataset it builds, so each batch's datasets take whatever value the DAL holds
            ' at the moment they are constructed.
            Return m_ImportacionCartaPorte_DAL.ConnectionString
        End Get
        Set(ByVal value As String)
            ' A value set between two passes of ImportXML affects only the next batch. Datasets
            ' that are already built keep the string they were given through their own
            ' ConnectionString setter.
            m_ImportacionCartaPorte_DAL.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until a caller sets it. ImportXML treats Nothing, an empty string and a
    ''' whitespace-only string the same way and keeps the default log directory in all three cases.
    ''' </summary>
    Private _ExecutionPath As String
    ''' <summary>
    ''' Only ImportXML reads this property. testProcesImport does not, so a manual test logs under
    ''' whatever Directorio holds. That is the constructor's default unless an earlier ImportXML
    ''' call on the same instance replaced it.
    ''' </summary>
    Public Property ExecutionPath As String
        Get
            Return _ExecutionPath
        End Get
        Set(ByVal value As String)
            _ExecutionPath = value
        End Set
    End Property


    ''' <summary>
    ''' The callback is optional. When it is set, ProcesImport sends it one PROGRESS event for each
    ''' invoice that parses without error.
    ''' </summary>
    Private _callback As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack
    ''' <summary>
    ''' FireEvent on this object is called from inside the pool task that ProcesImport starts, not
    ''' from the thread that called ImportXML. testProcesImport calls it directly on its own calling
    ''' thread.
    ''' </summary>
    Public Property callback() As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack
        Get
            Return _callback
        End Get
        Set(ByVal value As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
            _callback = value
        End Set
    End Property


    ''' <summary>
    ''' Backing field for the log directory. When the path is built with Path.Combine it has no
    ''' trailing separator. That matters because every log path appends "\Bitacora..." by plain
    ''' string concatenation rather than by Combine.
    ''' </summary>
    Private _Directorio As String
    ''' <summary>
    ''' Written by the constructor and by ImportXML. Read by ImportXML, ProcesImport and
    ''' testProcesImport to build the log file path, and passed to ValidExistBook as its directory
    ''' argument. A value set by a caller that ends in a backslash gives a doubled separator in the
    ''' log path. For example, "C:\Logs\" becomes "C:\Logs\\BitacoraGUARDATA.txt".
    ''' </summary>
    Public Property Directorio As String
        Get
            Return _Directorio
        End Get
        Set(ByVal value As String)
            _Directorio = value
        End Set
    End Property


#End Region

#End Region

    ''' <summary>
    ''' The DAL is created here because ConnectionString reads and writes through it. The log
    ''' directory defaults to Temp under the application base directory until ImportXML applies
    ''' ExecutionPath.
    ''' </summary>
    Public Sub New()
        ' The DAL must be created before anything touches ConnectionString, because both accessors
        ' of that property dereference it without a null check.
        m_ImportacionCartaPorte_DAL = New CLS_ImportacionCartaPorte_DAL
        ' With a base directory of "C:\App\", Path.Combine gives "C:\App\Temp". Combine adds or
        ' reuses the separator, so "C:\App" and "C:\App\" give the same result. The directory is
        ' not created here; ImportXML and testProcesImport create it before they write.
        Directorio = IO.Path.Combine(
    AppDomain.CurrentDomain.BaseDirectory,
    "Temp")
    End Sub

    ''' <summary>
    ''' Imports batches for one module until a batch returns no rows or the retry budget runs out.
    ''' An exception outside the loop is thrown on to the caller.
    ''' </summary>
    Public Sub ImportXML(Modulo As eModuleName)
        ' Failures that reach the outer catch come from work outside the inner Try. Examples are
        ' creating the directory, the book checks and their log writes, the duration line, or a
        ' log write that fails inside the inner catch. The caller receives them unchanged.
        Try
            ' The initial True has no effect, because ValidExistBook overwrites the flag before
            ' the loop condition is first read.
            Dim procesar As Boolean = True
            ' The retry budget covers the whole run. A successful pass does not restore it, so
            ' three failed passes end the run even when they are spread apart.
            Dim Reintentos As Integer = 3
            ' This list holds the UUIDs that failed in any earlier pass of this run. It lets the
            ' loop tell new failures from repeated ones.
            Dim ListUnprocessed = New List(Of String)
            ' The stopwatch spans the book check, every pass and every 10 ms retry pause. The
            ' logged duration is therefore the wall time of the whole run, not of the last batch.
            Dim timer As New Stopwatch()
            timer.Start()
            ' When ExecutionPath is set, it replaces the default BaseDirectory\Temp chosen in the
            ' constructor. The log and its directory follow the new path.
            If Not String.IsNullOrWhiteSpace(ExecutionPath) Then
                Directorio = IO.Path.Combine(ExecutionPath, "Temp")
            End If
            ' The log file is written inside this directory, so the directory must exist before
            ' the first AppendAllLines call.
            If Not IO.Directory.Exists(Directorio) Then
                ' CreateDirectory also creates any missing parent folders, so a deep ExecutionPath
                ' needs no preparation. It does nothing when the folder already exists.
                IO.Directory.CreateDirectory(Directorio)
            End If
            ' When a required book is missing, the loop never runs. Only the duration line below
            ' is written, after the message from ValidExistBook.
            procesar = ValidExistBook(Directorio, Modulo)


            ' The condition is read at the top of each pass. Four things set it to False:
            ' ValidExistBook failing, a batch with zero rows, a Nothing result, and the retry
            ' budget reaching zero.
            While procesar = True
                ' Every exception from one pass lands in this inner catch, including the ones
                ' thrown on purpose below. A bad batch therefore costs one retry instead of ending
                ' the method.
                Try
                    ' The log path is Directorio plus a backslash and the module's enum name. For
                    ' example, Directorio "C:\App\Temp" and GUARDATA give
                    ' "C:\App\Temp\BitacoraGUARDATA.txt".
                    IO.File.AppendAllLines(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"INICANDO PROCESO DE IMPORTACION"})


                    ' ProcesImport blocks until its pool task finishes, so passes never overlap.
                    ' The next fetch starts only after the previous batch has been saved, rolled
                    ' back or skipped.
                    Dim oResult = ProcesImport(Modulo)


                    ' This line also runs for ERROR results, because their throw comes after it. A
                    ' failed pass therefore still logs "TERMINANDO PROCESO DE IMPORTACION" before
                    ' its retry line.
                    IO.File.AppendAllLines(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"TERMINANDO PROCESO DE IMPORTACION"})

                    ' When the result is Nothing, the Else branch ends the loop without touching
                    ' the retry budget and without logging "VALIDANDO RESULTADO".
                    If oResult IsNot Nothing Then
                        ' Logged before the result is inspected, so even a batch that becomes an
                        ' exception just below leaves this line in the log.
                        IO.File.AppendAllLines(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"VALIDANDO RESULTADO"})

                        ' An ERROR result is turned into an exception so that the catch below
                        ' counts it against the retries, the same way as an exception thrown
                        ' inside the pass.
                        If oResult.ResultType = CLS_ImportResult_Info.eResultType.ERROR Then
                            ' The catch logs only the retry count, so the text in oResult.Message
                            ' does not reach the log from here. For save failures, ProcesImport
                            ' has already written its own error line to the same file.
                            Throw New Exception(oResult.Message)
                        End If

                        ' The loop goes on while a batch still returns rows. A batch with zero
                        ' rows, as with "Sin Comprobantes", ends the run after this pass.
                        procesar = oResult.TotalRegisters > 0
                        ' The logged flag is the value after this pass, for example "procesar:
                        ' False" for an empty batch. The retry check after the Try can still turn
                        ' a logged True into False.
                        IO.File.AppendAllLines(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {String.Format("procesar: {0}", procesar.ToString())})
                        ' Unprocessed holds one UUID per invoice that failed to parse in this
                        ' batch. A batch in which every invoice parsed skips this whole block and
                        ' costs no retry, however many rows it had.
                        If oResult.Unprocessed.Count > 0 Then
                            IO.File.AppendAllLines(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"EXISTE NO PROCESADOS"})
                            ' reiniciar stays True only when none of this pass's failures is new.
                            ' Every UUID seen for the first time is recorded, so that later passes
                            ' can recognise it.
                            Dim reiniciar As Boolean = True
                            ' Contains is a linear search over a list that only grows during the
                            ' run. With n distinct failed UUIDs collected so far, each check costs
                            ' up to n comparisons.
                            For Each item As String In oResult.Unprocessed
                                If ListUnprocessed.Contains(item) = False Then
                                    ListUnprocessed.Add(item)
                                    ' One new UUID is enough to mark the pass as progress.
                                    ' Example: a batch of 10 rows that returns 9 known failures
                                    ' and 1 new one sets reiniciar to False, so the pass costs no
                                    ' retry.
                                    reiniciar = False
                                End If
                            Next

                            ' The pass counts as a failure only when every fetched row failed and
                            ' all of them had already failed before. Example: pass 1 fetches 10
                            ' rows and all 10 fail as new UUIDs, so there is no throw. Pass 2 gets
                            ' the same 10 back and throws, leaving 2 retries. Passes 3 and 4 bring
                            ' the count to 0, and the loop ends after four passes.
                            If reiniciar AndAlso oResult.TotalRegisters = oResult.Unprocessed.Count Then
                                ' The message is empty. The log records only the remaining retries
                                ' for this failure.
                                Throw New Exception("")
                            End If
                        End If
                    Else
                        ' A Nothing result ends the run at once. The log then shows "TERMINANDO"
                        ' for this pass and the duration line after the loop.
                        procesar = False
                    End If

                    ' Written only when the pass finished without throwing. A failed pass shows
                    ' the "Reintentos restantes" line in its place.
                    IO.File.AppendAllLines(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"TERMINANDO"})
                Catch ex As Exception
                    ' The logged value is read before the decrement, so the first failure logs
                    ' "Reintentos restantes: 3".
                    IO.File.AppendAllLines(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {String.Format("Reintentos restantes: {0} ", Reintentos)})
                    ' Reintentos counts down from 3 and is never reset within a run. At most three
                    ' failed passes happen before the check below ends the loop.
                    Reintentos = Reintentos - 1
                    ' A 10 ms pause follows every failed pass. It is the only delay between a
                    ' failure and the next fetch; a successful pass starts the next batch with no
                    ' pause.
                    Threading.Thread.Sleep(10)
                End Try
                ' This check runs after every pass, whether it succeeded or failed. At zero the
                ' loop ends even when the last result would have asked for another pass.
                If Reintentos <= 0 Then
                    ' The flag is set here rather than leaving the loop with Exit While. The loop
                    ' then ends through its own condition, and the duration line after it is still
                    ' written.
                    procesar = False
                End If

            End While
            ' Reached only on the normal path. When an exception escapes to the outer catch, the
            ' timer is not stopped and no duration is logged.
            timer.Stop()
            ' ElapsedMilliseconds is a Long written as plain digits. A run of 2.5 seconds logs
            ' "Proceso Terminado. Duracion: 2500 ", with the trailing space that the format string
            ' adds.
            IO.File.AppendAllLines(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {String.Format("Proceso Terminado. Duracion: {0} ", timer.ElapsedMilliseconds.ToString)})
        Catch ex As Exception
            ' The bare Throw keeps the original stack trace, so the caller sees where inside the
            ' run the failure began.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes the single complement header row for a 1.0 invoice. CpGuid = id is the key that every
    ''' other table's ParentCpGuid refers to. FiguraTransporte and Mercancias are read without null
    ''' checks. A complement missing either one throws, and the caller then discards the whole
    ''' invoice.
    ''' </summary>
    Private Sub ParseToDataTableComplementoCartaPorte(ByRef bdsComplementoCartaPorte As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Any exception in the body is rewrapped with this method's name as a prefix. Only the
        ' message is carried over, so the new exception has no InnerException and loses the
        ' original type.
        Try
            ' NewRow builds a row with the table's schema but does not attach it. The row joins
            ' the table only at Rows.Add, so a throw on any earlier line leaves HeaderTable as it
            ' was for this invoice.
            Dim drComplemento = bdsComplementoCartaPorte.HeaderTable.NewRow()
            drComplemento.BeginEdit()
            ' The caller passes an Integer, which widens to this Decimal parameter. Every row
            ' written for one invoice, in every table, carries the same ComprobanteId.
            drComplemento("ComprobanteId") = ComprobanteId
            drComplemento("EntradaSalidaMercancia") = CartaporteInfo.EntradaSalidaMerc
            drComplemento("ViaEntradaSalida") = CartaporteInfo.ViaEntradaSalida
            ' FiguraTransporte is dereferenced here, before Mercancias. A complement missing both
            ' nodes fails on this line with a null reference.
            drComplemento("FiguraCveTransporte") = CartaporteInfo.FiguraTransporte.CveTransporte
            drComplemento("UnidadPeso") = CartaporteInfo.Mercancias.UnidadPeso
            drComplemento("Version") = CartaporteInfo.Version
            ' The value is stored as a Boolean. It is True only when TranspInternac equals the Sí
            ' member, and False for any other value.
            drComplemento("TransporteInternacional") = (CartaporteInfo.TranspInternac = CFDLib.Entities.Complementos.CartaPorte.CartaPorteTranspInternac.Sí)
            drComplemento("TotalDistanciaRecorrida") = CartaporteInfo.TotalDistRec
            drComplemento("PesoBrutoTotal") = CartaporteInfo.Mercancias.PesoBrutoTotal
            drComplemento("PesoNetoTotal") = CartaporteInfo.Mercancias.PesoNetoTotal
            drComplemento("NumTotalMercancias") = CartaporteInfo.Mercancias.NumTotalMercancias
            drComplemento("CargoPorTasacion") = CartaporteInfo.Mercancias.CargoPorTasacion
            ' The invoice guid given by the caller is stored here under CpGuid. ProcesImport
            ' matches it against ParentCpGuid when it fills CartaPorteId, and Descartar uses the
            ' same value to remove this row.
            drComplemento("CpGuid") = id

            ' These checks run one after another with no Else, so when several transport nodes are
            ' present the last match wins. Rail beats air, air beats sea and sea beats road.
            ' Example: sea and rail both present give 4. With none present, TipoTransporte stays
            ' unset.
            If CartaporteInfo.Mercancias.AutotransporteFederal IsNot Nothing Then drComplemento("TipoTransporte") = 1
            If CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then drComplemento("TipoTransporte") = 2
            If CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing Then drComplemento("TipoTransporte") = 3
            If CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing Then drComplemento("TipoTransporte") = 4
            drComplemento.EndEdit()
            ' Adding the row is the last step. The header appears in HeaderTable only after every
            ' field and the transport type have been read without error.
            bdsComplementoCartaPorte.HeaderTable.Rows.Add(drComplemento)
        Catch ex As Exception
            ' The per-invoice catch in ProcesImport records only the UUID, so this prefixed
            ' message is not written to the log by that caller.
            Throw New Exception("ParseToDataTableComplementoCartaPorte: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the complement header for a 2.0 invoice. Unlike 1.0 it writes no FiguraCveTransporte
    ''' and adds PaisOrigenDestino. The error prefix is the same as in the 1.0 method.
    ''' </summary>
    Private Sub ParseToDataTableComplementoCartaPorte20(ByRef bdsComplementoCartaPorte As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Same wrapping rule as the 1.0 header: a throw anywhere inside becomes a new exception
        ' that carries only the prefixed message.
        Try
            ' As in 1.0, the row stays detached until Rows.Add, so a failure on any field leaves
            ' the table untouched for this invoice.
            Dim drComplemento = bdsComplementoCartaPorte.HeaderTable.NewRow()
            drComplemento.BeginEdit()
            drComplemento("ComprobanteId") = ComprobanteId
            drComplemento("EntradaSalidaMercancia") = CartaporteInfo.EntradaSalidaMerc
            drComplemento("ViaEntradaSalida") = CartaporteInfo.ViaEntradaSalida
            ' Mercancias is read with no null check, so a 2.0 complement without it throws here,
            ' and the caller discards the invoice.
            drComplemento("UnidadPeso") = CartaporteInfo.Mercancias.UnidadPeso
            ' Version is copied from the parsed complement itself, not from the
            ' objCartaPorte.Version value that chose this 2.0 method in ProcesImport.
            drComplemento("Version") = CartaporteInfo.Version
            ' The comparison uses the 2.0 enum's Sí member. As in 1.0, any other value stores
            ' False.
            drComplemento("TransporteInternacional") = (CartaporteInfo.TranspInternac = CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.Sí)
            drComplemento("TotalDistanciaRecorrida") = CartaporteInfo.TotalDistRec
            drComplemento("PesoBrutoTotal") = CartaporteInfo.Mercancias.PesoBrutoTotal
            drComplemento("PesoNetoTotal") = CartaporteInfo.Mercancias.PesoNetoTotal
            drComplemento("NumTotalMercancias") = CartaporteInfo.Mercancias.NumTotalMercancias
            drComplemento("CargoPorTasacion") = CartaporteInfo.Mercancias.CargoPorTasacion
            ' Only the 2.0 header fills PaisOrigenDestino. Rows written by the 1.0 method leave it
            ' unset.
            drComplemento("PaisOrigenDestino") = CartaporteInfo.PaisOrigenDestino
            ' The 2.0 header uses the same CpGuid column for the invoice guid. Descartar and the
            ' linking loops in ProcesImport therefore treat rows of both versions alike.
            drComplemento("CpGuid") = id

            ' Here an ElseIf chain is used, so the first present node wins. Road beats sea, sea
            ' beats air and air beats rail, which is the reverse order of the 1.0 method. With
            ' none present, TipoTransporte stays unset.
            If CartaporteInfo.Mercancias.Autotransporte IsNot Nothing Then
                drComplemento("TipoTransporte") = 1
            ElseIf CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then
                drComplemento("TipoTransporte") = 2
            ElseIf CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing Then
                drComplemento("TipoTransporte") = 3
            ElseIf CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing Then
                drComplemento("TipoTransporte") = 4
            End If
            drComplemento.EndEdit()
            ' As in 1.0, the row is added only after every field and the transport type are set.
            bdsComplementoCartaPorte.HeaderTable.Rows.Add(drComplemento)
        Catch ex As Exception
            Throw New Exception("ParseToDataTableComplementoCartaPorte: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one location row per Ubicacion, in document order, each linked by ParentCpGuid. When
    ''' Ubicaciones is Nothing, no rows are written and no error is raised.
    ''' </summary>
    Private Sub ParseToDataTableCartaPorteUbicaciones(ByRef bdsCartaPorteUbicaciones As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' A throw from any location is rewrapped with this method's prefix. Rows already added for
        ' earlier locations of the same invoice stay in the table until the caller's Descartar
        ' removes them by ParentCpGuid.
        Try
            If CartaporteInfo.Ubicaciones IsNot Nothing Then
                ' The array length is read once, before the loop, and is used only to decide which
                ' rows are intermediate.
                Dim nCount As Integer = CartaporteInfo.Ubicaciones.Length
                Dim nIndex As Integer = 0
                For Each Ubicacion In CartaporteInfo.Ubicaciones
                    ' The increment comes before the row is built, so nIndex is 1-based: the first
                    ' location sees 1 and the last sees nCount.
                    nIndex = nIndex + 1
                    ' Each location gets its own detached row, which is attached only at the end
                    ' of its iteration.
                    Dim drUbicacion = bdsCartaPorteUbicaciones.HeaderTable.NewRow()
                    drUbicacion.BeginEdit()
                    ' ParentCpGuid holds the invoice guid, the same value stored as CpGuid on the
                    ' complement row. ProcesImport joins the two on this value to copy the
                    ' complement's num_doc into CartaPorteId.
                    drUbicacion("ParentCpGuid") = id
                    drUbicacion("ComprobanteId") = ComprobanteId
                    ' TipoEstacion is copied as-is, whether the location is an origin, a
                    ' destination or neither.
                    drUbicacion("TipoEstacion") = Ubicacion.TipoEstacion
                    ' nIndex starts at 1, so the first and last locations are never intermediate.
                    ' With 4 locations the values are False, True, True, False. With 1 or 2
                    ' locations none is intermediate. And evaluates both sides, which gives the
                    ' same result as AndAlso for these two plain comparisons.
                    drUbicacion("Intermedio") = nIndex > 1 And nIndex < nCount
                    drUbicacion("DistanciaRecorrida") = Ubicacion.DistanciaRecorrida
                    ' Without an address, the ten address columns stay unset for that row. No
                    ' DomicilioEspecificado flag is written for locations, unlike the 1.0 party
                    ' tables.
                    If Ubicacion.Domicilio IsNot Nothing Then
                        drUbicacion("Pais") = Ubicacion.Domicilio.Pais
                        drUbicacion("Calle") = Ubicacion.Domicilio.Calle
                        drUbicacion("NumeroExterior") = Ubicacion.Domicilio.NumeroExterior
                        drUbicacion("NumeroInterior") = Ubicacion.Domicilio.NumeroInterior
                        drUbicacion("Colonia") = Ubicacion.Domicilio.Colonia
                        drUbicacion("Localidad") = Ubicacion.Domicilio.Localidad
                        drUbicacion("Referencia") = Ubicacion.Domicilio.Referencia
                        drUbicacion("Municipio") = Ubicacion.Domicilio.Municipio
                        drUbicacion("Estado") = Ubicacion.Domicilio.Estado
                        drUbicacion("CodigoPostal") = Ubicacion.Domicilio.CodigoPostal
                    End If
                    ' Origen and Destino fill the same columns. If a location carried both, the
                    ' Destino block runs second and its values overwrite the Origen ones.
                    If Ubicacion.Origen IsNot Nothing Then
                        ' Replace removes every occurrence of "OR", not only a leading one. For
                        ' example, "OR000123" becomes "000123". A null IDOrigen throws, and the
                        ' caller then discards the invoice.
                        drUbicacion("IDUbicacion") = Ubicacion.Origen.IDOrigen.Replace("OR", "")
                        ' The station and party columns below come from the Origen node. A
                        ' location without Origen or Destino leaves all of them unset.
                        drUbicacion("NombreEstacion") = Ubicacion.Origen.NombreEstacion
                        drUbicacion("NavegacionTrafico") = Ubicacion.Origen.NavegacionTrafico.ToString()
                        drUbicacion("ResidenciaFiscal") = Ubicacion.Origen.ResidenciaFiscal
                        drUbicacion("NumEstacion") = Ubicacion.Origen.NumEstacion
                        drUbicacion("NumRegIdTrib") = Ubicacion.Origen.NumRegIdTrib
                        ' Origen supplies its departure time here, and Destino supplies its
                        ' scheduled arrival time further down. Both go into the same FechaHora
                        ' column.
                        drUbicacion("FechaHora") = Ubicacion.Origen.FechaHoraSalida
                        drUbicacion("Nombre") = Ubicacion.Origen.NombreRemitente
                        drUbicacion("RFC") = Ubicacion.Origen.RFCRemitente
                        ' A party counts as foreign whenever NumRegIdTrib holds any non-blank
                        ' text. The same rule is used for every party table in this class.
                        drUbicacion("Extranjero") = Not String.IsNullOrWhiteSpace(Ubicacion.Origen.NumRegIdTrib)
                        ' The TipoUbicacion column stores the enum member's name as text.
                        drUbicacion("TipoUbicacion") = CartaPorteCore.General.CLS_Enumeradores.eTipoUbicacion.Origen.ToString()
                    End If
                    ' Checked after Origen. For a location with both nodes, the Destino values are
                    ' stored, including TipoUbicacion "Destino".
                    If Ubicacion.Destino IsNot Nothing Then
                        ' Replace removes every "DE" in the id, so "DE000045" becomes "000045". A
                        ' null IDDestino throws, and the caller discards the invoice.
                        drUbicacion("IDUbicacion") = Ubicacion.Destino.IDDestino.Replace("DE", "")
                        drUbicacion("NombreEstacion") = Ubicacion.Destino.NombreEstacion
                        drUbicacion("NavegacionTrafico") = Ubicacion.Destino.NavegacionTrafico.ToString()
                        drUbicacion("ResidenciaFiscal") = Ubicacion.Destino.ResidenciaFiscal
                        drUbicacion("NumEstacion") = Ubicacion.Destino.NumEstacion
                        drUbicacion("NumRegIdTrib") = Ubicacion.Destino.NumRegIdTrib
                        drUbicacion("FechaHora") = Ubicacion.Destino.FechaHoraProgLlegada
                        drUbicacion("Nombre") = Ubicacion.Destino.NombreDestinatario
                        drUbicacion("RFC") = Ubicacion.Destino.RFCDestinatario
                        drUbicacion("Extranjero") = Not String.IsNullOrWhiteSpace(Ubicacion.Destino.NumRegIdTrib)
                        drUbicacion("TipoUbicacion") = CartaPorteCore.General.CLS_Enumeradores.eTipoUbicacion.Destino.ToString()
                    End If
                    ' The row is added even when it has neither Origen nor Destino. It then
                    ' carries only the link columns, TipoEstacion, Intermedio, DistanciaRecorrida
                    ' and any address.
                    drUbicacion.EndEdit()
                    bdsCartaPorteUbicaciones.HeaderTable.Rows.Add(drUbicacion)
                Next
            End If
        Catch ex As Exception
            ' Rewrapped with the method's prefix. Earlier locations of this invoice that are
            ' already in the table are left for the caller's Descartar to remove.
            Throw New Exception("ParseToDataTableCartaPorteUbicaciones: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The 2.0 location carries its fields directly, with TipoUbicacion in place of Origen and
    ''' Destino sub-nodes. The address is still optional.
    ''' </summary>
    Private Sub ParseToDataTableCartaPorteUbicaciones20(ByRef bdsCartaPorteUbicaciones As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Same wrapping rule and same partial-row behaviour as the 1.0 location parser.
        Try
            ' A 2.0 complement without Ubicaciones writes no location rows and raises no error.
            If CartaporteInfo.Ubicaciones IsNot Nothing Then
                Dim nCount As Integer = CartaporteInfo.Ubicaciones.Length
                Dim nIndex As Integer = 0
                For Each Ubicacion In CartaporteInfo.Ubicaciones
                    nIndex = nIndex + 1
                    Dim drUbicacion = bdsCartaPorteUbicaciones.HeaderTable.NewRow()
                    drUbicacion.BeginEdit()
                    drUbicacion("ParentCpGuid") = id
                    drUbicacion("ComprobanteId") = ComprobanteId
                    drUbicacion("TipoEstacion") = Ubicacion.TipoEstacion
                    If Ubicacion.Domicilio IsNot Nothing Then
                        drUbicacion("Pais") = Ubicacion.Domicilio.Pais
                        drUbicacion("Calle") = Ubicacion.Domicilio.Calle
                        drUbicacion("NumeroExterior") = Ubicacion.Domicilio.NumeroExterior
                        drUbicacion("NumeroInterior") = Ubicacion.Domicilio.NumeroInterior
                        drUbicacion("Colonia") = Ubicacion.Domicilio.Colonia
                        drUbicacion("Localidad") = Ubicacion.Domicilio.Localidad
                        drUbicacion("Referencia") = Ubicacion.Domicilio.Referencia
                        drUbicacion("Municipio") = Ubicacion.Domicilio.Municipio
                        drUbicacion("Estado") = Ubicacion.Domicilio.Estado
                        drUbicacion("CodigoPostal") = Ubicacion.Domicilio.CodigoPostal
                    End If

                    ' Same 1-based rule as 1.0. With 3 locations the values are False, True,
                    ' False; with 5 they are False, True, True, True, False.
                    drUbicacion("Intermedio") = nIndex > 1 And nIndex < nCount
                    drUbicacion("DistanciaRecorrida") = Ubicacion.DistanciaRecorrida
                    ' The type of each id is not checked here, so both "OR" and "DE" are removed.
                    ' For example, "DE000045" becomes "000045" and "OR000123" becomes "000123". A
                    ' null IDUbicacion throws.
                    drUbicacion("IDUbicacion") = Ubicacion.IDUbicacion.Replace("OR", "").Replace("DE", "")
                    drUbicacion("NombreEstacion") = Ubicacion.NombreEstacion
                    drUbicacion("NavegacionTrafico") = Ubicacion.NavegacionTrafico.ToString()
                    drUbicacion("ResidenciaFiscal") = Ubicacion.ResidenciaFiscal
                    drUbicacion("NumEstacion") = Ubicacion.NumEstacion
                    drUbicacion("NumRegIdTrib") = Ubicacion.NumRegIdTrib
                    ' The single 2.0 FechaHoraSalidaLlegada value fills FechaHora for both origin
                    ' and destination locations.
                    drUbicacion("FechaHora") = Ubicacion.FechaHoraSalidaLlegada
                    ' Name and RFC also come from combined sender-or-recipient fields, where 1.0
                    ' reads them from separate Origen and Destino nodes.
                    drUbicacion("Nombre") = Ubicacion.NombreRemitenteDestinatario
                    drUbicacion("RFC") = Ubicacion.RFCRemitenteDestinatario
                    drUbicacion("Extranjero") = Not String.IsNullOrWhiteSpace(Ubicacion.NumRegIdTrib)
                    ' TipoUbicacion is stored as the enum name in upper case.
                    drUbicacion("TipoUbicacion") = Ubicacion.TipoUbicacion.ToString().ToUpper()
                    drUbicacion.EndEdit()
                    ' Every 2.0 location row gets IDUbicacion and TipoUbicacion set before it is
                    ' added. In 1.0, a location with neither sub-node leaves both unset.
                    bdsCartaPorteUbicaciones.HeaderTable.Rows.Add(drUbicacion)
                Next
            End If
        Catch ex As Exception
            ' Shares its prefix with the 1.0 location parser, so a message cannot tell which
            ' version raised it.
            Throw New Exception("ParseToDataTableCartaPorteUbicaciones: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one goods header per Mercancia, each with a fresh row_guid. Each CantidadTransporta
    ''' entry becomes a detail row whose parent_row_guid is that guid. Mercancias itself is read
    ''' without a null check.
    ''' </summary>
    Private Sub ParseToDataTableMercancias(ByRef bdsMercancia As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' A throw is rethrown as a new exception with the same message and no method prefix,
        ' unlike the header and location parsers.
        Try
            ' An absent Mercancia array writes no goods rows, and the invoice still counts as
            ' parsed.
            If CartaporteInfo.Mercancias.Mercancia IsNot Nothing Then
                For Each mercancia In CartaporteInfo.Mercancias.Mercancia
                    ' The row_guid is generated once per goods item and links that item's
                    ' CantidadTransporta detail rows to its header.
                    Dim row_guid = System.Guid.NewGuid().ToString()
                    Dim drMercancia = bdsMercancia.HeaderTable.NewRow()
                    drMercancia.BeginEdit()
                    ' ParentCpGuid ties the goods header to the complement. The goods loop in
                    ' ProcesImport reads it to copy the complement's num_doc into CartaPorteId.
                    drMercancia("ParentCpGuid") = id
                    drMercancia("row_guid") = row_guid
                    drMercancia("ComprobanteId") = ComprobanteId
                    drMercancia("BienesTransportados") = mercancia.BienesTransp
                    drMercancia("ClaveUnidad") = mercancia.ClaveUnidad
                    drMercancia("ClaveSTCC") = mercancia.ClaveSTCC
                    drMercancia("Moneda") = mercancia.Moneda
                    drMercancia("CveMaterialPeligroso") = mercancia.CveMaterialPeligroso
                    drMercancia("Embalaje") = mercancia.Embalaje
                    drMercancia("FraccionArancelaria") = mercancia.FraccionArancelaria
                    drMercancia("Descripcion") = mercancia.Descripcion
                    drMercancia("Unidad") = mercancia.Unidad
                    drMercancia("Dimensiones") = mercancia.Dimensiones
                    drMercancia("DescripcionEmbalaje") = mercancia.DescripEmbalaje
                    drMercancia("UUIDComercioExterior") = mercancia.UUIDComercioExt
                    drMercancia("MaterialPeligroso") = mercancia.MaterialPeligroso
                    drMercancia("Cantidad") = mercancia.Cantidad
                    drMercancia("PesoEnKg") = mercancia.PesoEnKg
                    drMercancia("ValorMercancia") = mercancia.ValorMercancia
                    ' Without DetalleMercancia, the five Det columns stay unset for that item.
                    If mercancia.DetalleMercancia IsNot Nothing Then
                        drMercancia("DetUnidadPeso") = mercancia.DetalleMercancia.UnidadPeso
                        drMercancia("DetPesoBruto") = mercancia.DetalleMercancia.PesoBruto
                        drMercancia("DetPesoNeto") = mercancia.DetalleMercancia.PesoNeto
                        drMercancia("DetPesoTara") = mercancia.DetalleMercancia.PesoTara
                        drMercancia("DetNumPiezas") = mercancia.DetalleMercancia.NumPiezas
                    End If
                    drMercancia.EndEdit()
                    ' The header is added before its details. If a detail id is null, this item's
                    ' header is already in HeaderTable, and the caller's Descartar removes it by
                    ' ParentCpGuid.
                    bdsMercancia.HeaderTable.Rows.Add(drMercancia)

                    If mercancia.CantidadTransporta IsNot Nothing Then
                        ' Each CantidadTransporta entry becomes one detail row. An item with three
                        ' entries yields three details, all with this item's row_guid as
                        ' parent_row_guid.
                        For Each cantidadtransporta In mercancia.CantidadTransporta
                            Dim drMercanciaDetalle = bdsMercancia.DetailsTable.NewRow()
                            drMercanciaDetalle.BeginEdit()
                            drMercanciaDetalle("parent_row_guid") = row_guid
                            ' The "OR" and "DE" prefixes are stripped the same way as in the
                            ' location parsers, so these detail ids are in the same form as the
                            ' stored IDUbicacion values. Null ids throw.
                            drMercanciaDetalle("IDOrigen") = cantidadtransporta.IDOrigen.Replace("OR", "")
                            drMercanciaDetalle("IDDestino") = cantidadtransporta.IDDestino.Replace("DE", "")
                            ' The plural CvesTransporte property is stored in the singular
                            ' CveTransporte column.
                            drMercanciaDetalle("CveTransporte") = cantidadtransporta.CvesTransporte
                            drMercanciaDetalle("CantidadTransporta") = cantidadtransporta.Cantidad
                            drMercanciaDetalle.EndEdit()
                            bdsMercancia.DetailsTable.Rows.Add(drMercanciaDetalle)
                        Next
                    End If

                Next
            End If
        Catch ex As Exception
            ' The rethrow keeps only the message, so the per-invoice catch cannot tell a goods
            ' failure from any other failure.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The 2.0 goods parser also writes pedimentos and identification guides. Each one gets a
    ''' header whose row_guid is the goods item's row_guid, with detail rows under it.
    ''' </summary>
    Private Sub ParseToDataTableMercancias20(ByRef bdsMercancia As CLS_BookDataset, ByRef bdsPedimentos As CLS_BookDataset, ByRef bdsGuiasIdentificacion As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Same rethrow rule as 1.0: only the message is kept, with no prefix.
        Try
            ' Pedimentos and guides are reached only through goods items, so a complement without
            ' Mercancia writes none of them either.
            If CartaporteInfo.Mercancias.Mercancia IsNot Nothing Then

                For Each mercancia In CartaporteInfo.Mercancias.Mercancia
                    ' One guid per goods item is used four ways: as row_guid on the goods row, as
                    ' parent_row_guid on its details, and as row_guid on its pedimento and guide
                    ' headers.
                    Dim row_guid = System.Guid.NewGuid().ToString()
                    Dim drMercancia = bdsMercancia.HeaderTable.NewRow()
                    drMercancia.BeginEdit()
                    drMercancia("ParentCpGuid") = id
                    drMercancia("row_guid") = row_guid
                    drMercancia("ComprobanteId") = ComprobanteId
                    drMercancia("BienesTransportados") = mercancia.BienesTransp
                    drMercancia("ClaveSTCC") = mercancia.ClaveSTCC
                    drMercancia("Descripcion") = mercancia.Descripcion
                    drMercancia("Cantidad") = mercancia.Cantidad
                    drMercancia("ClaveUnidad") = mercancia.ClaveUnidad
                    drMercancia("Unidad") = mercancia.Unidad
                    drMercancia("Dimensiones") = mercancia.Dimensiones
                    drMercancia("MaterialPeligroso") = mercancia.MaterialPeligroso
                    drMercancia("CveMaterialPeligroso") = mercancia.CveMaterialPeligroso
                    drMercancia("Embalaje") = mercancia.Embalaje
                    drMercancia("DescripcionEmbalaje") = mercancia.DescripEmbalaje
                    drMercancia("PesoEnKg") = mercancia.PesoEnKg
                    drMercancia("ValorMercancia") = mercancia.ValorMercancia
                    drMercancia("Moneda") = mercancia.Moneda
                    drMercancia("FraccionArancelaria") = mercancia.FraccionArancelaria
                    drMercancia("UUIDComercioExterior") = mercancia.UUIDComercioExt
                    If mercancia.DetalleMercancia IsNot Nothing Then
                        ' 2.0 reads UnidadPesoMerc but stores it in the same DetUnidadPeso column
                        ' as 1.0.
                        drMercancia("DetUnidadPeso") = mercancia.DetalleMercancia.UnidadPesoMerc
                        drMercancia("DetPesoBruto") = mercancia.DetalleMercancia.PesoBruto
                        drMercancia("DetPesoNeto") = mercancia.DetalleMercancia.PesoNeto
                        drMercancia("DetPesoTara") = mercancia.DetalleMercancia.PesoTara
                        drMercancia("DetNumPiezas") = mercancia.DetalleMercancia.NumPiezas
                    End If
                    drMercancia.EndEdit()
                    ' Added before its details and before its pedimento and guide headers, so the
                    ' goods header is in the table when those rows are written.
                    bdsMercancia.HeaderTable.Rows.Add(drMercancia)

                    If mercancia.CantidadTransporta IsNot Nothing Then
                        For Each cantidadtransporta In mercancia.CantidadTransporta
                            Dim drMercanciaDetalle = bdsMercancia.DetailsTable.NewRow()
                            drMercanciaDetalle.BeginEdit()
                            drMercanciaDetalle("parent_row_guid") = row_guid
                            drMercanciaDetalle("IDOrigen") = cantidadtransporta.IDOrigen.Replace("OR", "")
                            drMercanciaDetalle("IDDestino") = cantidadtransporta.IDDestino.Replace("DE", "")
                            drMercanciaDetalle("CveTransporte") = cantidadtransporta.CvesTransporte
                            drMercanciaDetalle("CantidadTransporta") = cantidadtransporta.Cantidad
                            drMercanciaDetalle.EndEdit()
                            bdsMercancia.DetailsTable.Rows.Add(drMercanciaDetalle)
                        Next
                    End If

                    If mercancia.Pedimentos IsNot Nothing Then
                        ' One pedimento header is written per goods item that has a Pedimentos
                        ' array, not one per pedimento. An empty array still produces a header
                        ' with no details.
                        Dim drPedimentoHeader = bdsPedimentos.HeaderTable.NewRow()
                        ' This header is set without BeginEdit and EndEdit and carries only the
                        ' two link columns. After it is saved, the goods loop in ProcesImport
                        ' finds it by this row_guid and copies its num_doc into PedimentosId.
                        drPedimentoHeader("row_guid") = row_guid
                        ' ProcesImport adds this ParentCpGuid column in memory before parsing. It
                        ' lets Descartar remove the header when the invoice fails.
                        drPedimentoHeader("ParentCpGuid") = id
                        bdsPedimentos.HeaderTable.Rows.Add(drPedimentoHeader)

                        ' Each pedimento becomes one detail row under the header. An item with 2
                        ' pedimentos yields 1 header and 2 details, all keyed by the item's
                        ' row_guid.
                        For Each pedimento In mercancia.Pedimentos
                            Dim drPedimentos = bdsPedimentos.DetailsTable.NewRow()
                            drPedimentos.BeginEdit()
                            drPedimentos("parent_row_guid") = row_guid
                            drPedimentos("Pedimento") = pedimento.Pedimento

                            drPedimentos.EndEdit()
                            bdsPedimentos.DetailsTable.Rows.Add(drPedimentos)
                        Next
                    End If


                    If mercancia.GuiasIdentificacion IsNot Nothing Then
                        ' Guides follow the same pattern: one header per goods item that has a
                        ' GuiasIdentificacion array, keyed by the goods item's row_guid, with one
                        ' detail row per guide.
                        Dim drGuiaIdentificacionHeader = bdsGuiasIdentificacion.HeaderTable.NewRow()
                        ' Like the pedimento header, this one takes the goods item's row_guid, so
                        ' the goods row can later find its num_doc and store it in
                        ' GuiasIdentificacionId.
                        drGuiaIdentificacionHeader("row_guid") = row_guid
                        drGuiaIdentificacionHeader("ParentCpGuid") = id
                        bdsGuiasIdentificacion.HeaderTable.Rows.Add(drGuiaIdentificacionHeader)

                        ' Each guide's number, description and weight go into one detail row. An
                        ' item with 3 guides yields 1 header and 3 details.
                        For Each GuiaIdentificacion In mercancia.GuiasIdentificacion
                            Dim drGuiaIdentificacion = bdsGuiasIdentificacion.DetailsTable.NewRow()
                            drGuiaIdentificacion.BeginEdit()
                            drGuiaIdentificacion("parent_row_guid") = row_guid
                            drGuiaIdentificacion("NumeroGuiaIdentificacion") = GuiaIdentificacion.NumeroGuiaIdentificacion
                            drGuiaIdentificacion("Descripcion") = GuiaIdentificacion.DescripGuiaIdentificacion
                            drGuiaIdentificacion("Peso") = GuiaIdentificacion.PesoGuiaIdentificacion

                            drGuiaIdentificacion.EndEdit()
                            bdsGuiasIdentificacion.DetailsTable.Rows.Add(drGuiaIdentificacion)
                        Next
                    End If

                Next
            End If
        Catch ex As Exception
            ' Only the message survives the rethrow, with no prefix.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes at most one maritime header per invoice, with one detail row per container. The
    ''' row_guid is used only to link those containers to their header.
    ''' </summary>
    Private Sub ParseToDataTableTransporteMaritimo(ByRef bdsTransporteMaritimo As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            ' Without TransporteMaritimo nothing is written, so an invoice has zero or one
            ' maritime header.
            If CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then
                ' Used only inside this method to tie containers to their header. ProcesImport
                ' links the header to the complement through ParentCpGuid instead.
                Dim row_guid = System.Guid.NewGuid().ToString()

                Dim drTranspMaritimo = bdsTransporteMaritimo.HeaderTable.NewRow()
                drTranspMaritimo.BeginEdit()
                drTranspMaritimo("ParentCpGuid") = id
                drTranspMaritimo("row_guid") = row_guid
                drTranspMaritimo("ComprobanteId") = ComprobanteId
                drTranspMaritimo("PermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.PermSCT
                drTranspMaritimo("TipoEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoEmbarcacion
                drTranspMaritimo("NacionalidadEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NacionalidadEmbarc
                drTranspMaritimo("TipoCarga") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoCarga
                drTranspMaritimo("NumAutorizacionNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NumAutorizacionNaviero
                drTranspMaritimo("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPermisoSCT
                drTranspMaritimo("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAseg
                drTranspMaritimo("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPolizaSeguro
                drTranspMaritimo("Matricula") = CartaporteInfo.Mercancias.TransporteMaritimo.Matricula
                drTranspMaritimo("NumeroOMI") = CartaporteInfo.Mercancias.TransporteMaritimo.NumeroOMI
                drTranspMaritimo("NombreEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreEmbarc
                drTranspMaritimo("NumeroCertificadoITC") = CartaporteInfo.Mercancias.TransporteMaritimo.NumCertITC
                drTranspMaritimo("LineaNaviera") = CartaporteInfo.Mercancias.TransporteMaritimo.LineaNaviera
                drTranspMaritimo("NombreAgenteNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAgenteNaviero
                drTranspMaritimo("NumViaje") = CartaporteInfo.Mercancias.TransporteMaritimo.NumViaje
                drTranspMaritimo("NumConocimientoEmbarque") = CartaporteInfo.Mercancias.TransporteMaritimo.NumConocEmbarc
                drTranspMaritimo("AnioEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.AnioEmbarcacion
                drTranspMaritimo("UnidadesArqueoBruto") = CartaporteInfo.Mercancias.TransporteMaritimo.UnidadesDeArqBruto
                drTranspMaritimo("Eslora") = CartaporteInfo.Mercancias.TransporteMaritimo.Eslora
                drTranspMaritimo("Manga") = CartaporteInfo.Mercancias.TransporteMaritimo.Manga
                drTranspMaritimo("Calado") = CartaporteInfo.Mercancias.TransporteMaritimo.Calado
                drTranspMaritimo.EndEdit()
                ' Added before the containers, which are detail rows keyed by this header's
                ' row_guid.
                bdsTransporteMaritimo.HeaderTable.Rows.Add(drTranspMaritimo)

                ' Without Contenedor, the header is kept with no detail rows.
                If CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor IsNot Nothing Then
                    For Each contenedor In CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor
                        Dim drTranspMaritimoContenedor = bdsTransporteMaritimo.DetailsTable.NewRow()
                        drTranspMaritimoContenedor.BeginEdit()
                        drTranspMaritimoContenedor("parent_row_guid") = row_guid
                        drTranspMaritimoContenedor("TipoContenedor") = contenedor.TipoContenedor
                        drTranspMaritimoContenedor("MatriculaContenedor") = contenedor.MatriculaContenedor
                        drTranspMaritimoContenedor("NumPrecinto") = contenedor.NumPrecinto
                        drTranspMaritimoContenedor.EndEdit()
                        bdsTransporteMaritimo.DetailsTable.Rows.Add(drTranspMaritimoContenedor)
                    Next
                End If

            End If
        Catch ex As Exception
            ' Only the message survives the rethrow.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This is the 2.0 maritime parser. It writes the same columns as 1.0 and uses the same
    ''' header-and-container layout.
    ''' </summary>
    Private Sub ParseToDataTableTransporteMaritimo20(ByRef bdsTransporteMaritimo As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Same message-only rethrow as the 1.0 maritime parser.
        Try
            ' The same zero-or-one rule applies: at most one maritime header per 2.0 invoice.
            If CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then
                ' As in 1.0, this guid serves only to link containers to their header.
                Dim row_guid = System.Guid.NewGuid().ToString()

                Dim drTranspMaritimo = bdsTransporteMaritimo.HeaderTable.NewRow()
                drTranspMaritimo.BeginEdit()
                drTranspMaritimo("ParentCpGuid") = id
                drTranspMaritimo("row_guid") = row_guid
                drTranspMaritimo("ComprobanteId") = ComprobanteId
                drTranspMaritimo("PermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.PermSCT
                drTranspMaritimo("TipoEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoEmbarcacion
                drTranspMaritimo("NacionalidadEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NacionalidadEmbarc
                drTranspMaritimo("TipoCarga") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoCarga
                drTranspMaritimo("NumAutorizacionNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NumAutorizacionNaviero
                drTranspMaritimo("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPermisoSCT
                drTranspMaritimo("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAseg
                drTranspMaritimo("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPolizaSeguro
                drTranspMaritimo("Matricula") = CartaporteInfo.Mercancias.TransporteMaritimo.Matricula
                drTranspMaritimo("NumeroOMI") = CartaporteInfo.Mercancias.TransporteMaritimo.NumeroOMI
                drTranspMaritimo("NombreEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreEmbarc
                drTranspMaritimo("NumeroCertificadoITC") = CartaporteInfo.Mercancias.TransporteMaritimo.NumCertITC
                drTranspMaritimo("LineaNaviera") = CartaporteInfo.Mercancias.TransporteMaritimo.LineaNaviera
                drTranspMaritimo("NombreAgenteNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAgenteNaviero
                drTranspMaritimo("NumViaje") = CartaporteInfo.Mercancias.TransporteMaritimo.NumViaje
                drTranspMaritimo("NumConocimientoEmbarque") = CartaporteInfo.Mercancias.TransporteMaritimo.NumConocEmbarc
                drTranspMaritimo("AnioEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.AnioEmbarcacion
                drTranspMaritimo("UnidadesArqueoBruto") = CartaporteInfo.Mercancias.TransporteMaritimo.UnidadesDeArqBruto
                drTranspMaritimo("Eslora") = CartaporteInfo.Mercancias.TransporteMaritimo.Eslora
                drTranspMaritimo("Manga") = CartaporteInfo.Mercancias.TransporteMaritimo.Manga
                drTranspMaritimo("Calado") = CartaporteInfo.Mercancias.TransporteMaritimo.Calado
                drTranspMaritimo.EndEdit()
                bdsTransporteMaritimo.HeaderTable.Rows.Add(drTranspMaritimo)

                ' Without Contenedor, the 2.0 header also has no detail rows.
                If CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor IsNot Nothing Then
                    For Each contenedor In CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor
                        Dim drTranspMaritimoContenedor = bdsTransporteMaritimo.DetailsTable.NewRow()
                        drTranspMaritimoContenedor.BeginEdit()
                        drTranspMaritimoContenedor("parent_row_guid") = row_guid
                        drTranspMaritimoContenedor("TipoContenedor") = contenedor.TipoContenedor
                        drTranspMaritimoContenedor("MatriculaContenedor") = contenedor.MatriculaContenedor
                        drTranspMaritimoContenedor("NumPrecinto") = contenedor.NumPrecinto
                        drTranspMaritimoContenedor.EndEdit()
                        bdsTransporteMaritimo.DetailsTable.Rows.Add(drTranspMaritimoContenedor)
                    Next
                End If

            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the rail header, with DerechosDePaso as its detail rows. Each Carro becomes a header
    ''' in the separate car dataset, and that car's containers become detail rows under it.
    ''' </summary>
    Private Sub ParseToDataTableTransporteFerroViario(ByRef bdsTransporteFerroViario As CLS_BookDataset, ByRef bdsTransporteFerroViarioCarro As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            ' Zero or one rail header per invoice. The rights of way and cars below are written
            ' only when that header exists.
            If CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing Then
                ' This guid is used three ways: as row_guid of the rail header, as parent_row_guid
                ' of each right-of-way detail, and as ParentCpGuid of each car header.
                Dim row_guidTranspFerroviario = System.Guid.NewGuid().ToString()

                Dim drTranspFerroviario = bdsTransporteFerroViario.HeaderTable.NewRow()
                drTranspFerroviario.BeginEdit()
                ' Links the rail header to the complement. The rail loop in ProcesImport reads it
                ' to fill CartaPorteId.
                drTranspFerroviario("ParentCpGuid") = id
                drTranspFerroviario("row_guid") = row_guidTranspFerroviario
                drTranspFerroviario("ComprobanteId") = ComprobanteId
                drTranspFerroviario("TipoDeServicio") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeServicio
                ' Concesionario is written only by 1.0. The 2.0 parser writes TipoDeTrafico in its
                ' place.
                drTranspFerroviario("Concesionario") = CartaporteInfo.Mercancias.TransporteFerroviario.Concesionario
                drTranspFerroviario("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteFerroviario.NumPolizaSeguro
                drTranspFerroviario("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteFerroviario.NombreAseg
                drTranspFerroviario.EndEdit()
                bdsTransporteFerroViario.HeaderTable.Rows.Add(drTranspFerroviario)

                ' Each DerechoDePaso becomes one detail row of the rail dataset itself, not of the
                ' car dataset.
                If CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso IsNot Nothing Then
                    For Each derechosDePaso In CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso
                        Dim drTranspFerroviarioDerechosDePaso = bdsTransporteFerroViario.DetailsTable.NewRow()
                        drTranspFerroviarioDerechosDePaso.BeginEdit()
                        drTranspFerroviarioDerechosDePaso("parent_row_guid") = row_guidTranspFerroviario
                        drTranspFerroviarioDerechosDePaso("KilometrajePagado") = derechosDePaso.KilometrajePagado
                        drTranspFerroviarioDerechosDePaso("TipoDerechoDePaso") = derechosDePaso.TipoDerechoDePaso
                        drTranspFerroviarioDerechosDePaso.EndEdit()
                        bdsTransporteFerroViario.DetailsTable.Rows.Add(drTranspFerroviarioDerechosDePaso)
                    Next
                End If

                If CartaporteInfo.Mercancias.TransporteFerroviario.Carro IsNot Nothing Then
                    For Each carro In CartaporteInfo.Mercancias.TransporteFerroviario.Carro
                        ' Each car gets its own guid, so containers of different cars stay apart.
                        ' Two cars with 3 and 1 containers give 2 car headers and 4 container
                        ' details: 3 under the first guid and 1 under the second.
                        Dim row_guidTranspFerroviarioCarro = System.Guid.NewGuid().ToString()
                        Dim drTranspFerroviarioCarro = bdsTransporteFerroViarioCarro.HeaderTable.NewRow()

                        drTranspFerroviarioCarro.BeginEdit()
                        ' A car's ParentCpGuid holds the rail header's row_guid, not the invoice
                        ' guid. ProcesImport relies on this when it looks cars up in the rail
                        ' table's row_guid column.
                        drTranspFerroviarioCarro("ParentCpGuid") = row_guidTranspFerroviario
                        drTranspFerroviarioCarro("row_guid") = row_guidTranspFerroviarioCarro
                        ' The car also stores ComprobanteId. The per-invoice catch in ProcesImport
                        ' filters on this column to remove this invoice's cars.
                        drTranspFerroviarioCarro("ComprobanteId") = ComprobanteId
                        drTranspFerroviarioCarro("TipoCarro") = carro.TipoCarro
                        drTranspFerroviarioCarro("MatriculaCarro") = carro.MatriculaCarro
                        drTranspFerroviarioCarro("GuiaCarro") = carro.GuiaCarro
                        drTranspFerroviarioCarro("ToneladasNetasCarro") = carro.ToneladasNetasCarro
                        drTranspFerroviarioCarro.EndEdit()
                        bdsTransporteFerroViarioCarro.HeaderTable.Rows.Add(drTranspFerroviarioCarro)

                        ' A car without Contenedor gets no detail rows.
                        If carro.Contenedor IsNot Nothing Then
                            For Each contenedor In carro.Contenedor
                                Dim drTranspFerroviarioCarroContenedor = bdsTransporteFerroViarioCarro.DetailsTable.NewRow()

                                drTranspFerroviarioCarroContenedor.BeginEdit()
                                drTranspFerroviarioCarroContenedor("parent_row_guid") = row_guidTranspFerroviarioCarro
                                drTranspFerroviarioCarroContenedor("TipoContenedor") = contenedor.TipoContenedor
                                drTranspFerroviarioCarroContenedor("PesoContenedorVacio") = contenedor.PesoContenedorVacio
                                drTranspFerroviarioCarroContenedor("PesoNetoMercancia") = contenedor.PesoNetoMercancia
                                drTranspFerroviarioCarroContenedor.EndEdit()
                                bdsTransporteFerroViarioCarro.DetailsTable.Rows.Add(drTranspFerroviarioCarroContenedor)
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Only the message survives the rethrow.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This is the 2.0 rail parser. It writes TipoDeTrafico where 1.0 writes Concesionario. Cars
    ''' and containers follow the same layout as in 1.0.
    ''' </summary>
    Private Sub ParseToDataTableTransporteFerroViario20(ByRef bdsTransporteFerroViario As CLS_BookDataset, ByRef bdsTransporteFerroViarioCarro As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Same message-only rethrow as the 1.0 rail parser.
        Try
            If CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing Then
                ' This guid has the same three uses as in 1.0: rail row_guid, right-of-way parent,
                ' and car ParentCpGuid.
                Dim row_guidTranspFerroviario = System.Guid.NewGuid().ToString()

                Dim drTranspFerroviario = bdsTransporteFerroViario.HeaderTable.NewRow()
                drTranspFerroviario.BeginEdit()
                drTranspFerroviario("ParentCpGuid") = id
                drTranspFerroviario("row_guid") = row_guidTranspFerroviario
                drTranspFerroviario("ComprobanteId") = ComprobanteId
                drTranspFerroviario("TipoDeServicio") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeServicio
                drTranspFerroviario("TipoDeTrafico") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeTrafico
                drTranspFerroviario("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteFerroviario.NumPolizaSeguro
                drTranspFerroviario("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteFerroviario.NombreAseg
                drTranspFerroviario.EndEdit()
                bdsTransporteFerroViario.HeaderTable.Rows.Add(drTranspFerroviario)

                If CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso IsNot Nothing Then
                    For Each derechosDePaso In CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso
                        Dim drTranspFerroviarioDerechosDePaso = bdsTransporteFerroViario.DetailsTable.NewRow()
                        drTranspFerroviarioDerechosDePaso.BeginEdit()
                        drTranspFerroviarioDerechosDePaso("parent_row_guid") = row_guidTranspFerroviario
                        drTranspFerroviarioDerechosDePaso("KilometrajePagado") = derechosDePaso.KilometrajePagado
                        drTranspFerroviarioDerechosDePaso("TipoDerechoDePaso") = derechosDePaso.TipoDerechoDePaso
                        drTranspFerroviarioDerechosDePaso.EndEdit()
                        bdsTransporteFerroViario.DetailsTable.Rows.Add(drTranspFerroviarioDerechosDePaso)
                    Next
                End If

                If CartaporteInfo.Mercancias.TransporteFerroviario.Carro IsNot Nothing Then
                    For Each carro In CartaporteInfo.Mercancias.TransporteFerroviario.Carro
                        Dim row_guidTranspFerroviarioCarro = System.Guid.NewGuid().ToString()
                        Dim drTranspFerroviarioCarro = bdsTransporteFerroViarioCarro.HeaderTable.NewRow()

                        drTranspFerroviarioCarro.BeginEdit()
                        ' As in 1.0, the car's ParentCpGuid is the rail header's row_guid, which
                        ' the car loop in ProcesImport looks up in the rail table.
                        drTranspFerroviarioCarro("ParentCpGuid") = row_guidTranspFerroviario
                        drTranspFerroviarioCarro("row_guid") = row_guidTranspFerroviarioCarro
                        drTranspFerroviarioCarro("ComprobanteId") = ComprobanteId
                        drTranspFerroviarioCarro("TipoCarro") = carro.TipoCarro
                        drTranspFerroviarioCarro("MatriculaCarro") = carro.MatriculaCarro
                        drTranspFerroviarioCarro("GuiaCarro") = carro.GuiaCarro
                        drTranspFerroviarioCarro("ToneladasNetasCarro") = carro.ToneladasNetasCarro
                        drTranspFerroviarioCarro.EndEdit()
                        bdsTransporteFerroViarioCarro.HeaderTable.Rows.Add(drTranspFerroviarioCarro)

                        If carro.Contenedor IsNot Nothing Then
                            For Each contenedor In carro.Contenedor
                                Dim drTranspFerroviarioCarroContenedor = bdsTransporteFerroViarioCarro.DetailsTable.NewRow()

                                drTranspFerroviarioCarroContenedor.BeginEdit()
                                drTranspFerroviarioCarroContenedor("parent_row_guid") = row_guidTranspFerroviarioCarro
                                drTranspFerroviarioCarroContenedor("TipoContenedor") = contenedor.TipoContenedor
                                drTranspFerroviarioCarroContenedor("PesoContenedorVacio") = contenedor.PesoContenedorVacio
                                drTranspFerroviarioCarroContenedor("PesoNetoMercancia") = contenedor.PesoNetoMercancia
                                drTranspFerroviarioCarroContenedor.EndEdit()
                                bdsTransporteFerroViarioCarro.DetailsTable.Rows.Add(drTranspFerroviarioCarroContenedor)
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a single air header per invoice, with no row_guid and no detail rows.
    ''' </summary>
    Private Sub ParseToDataTableTransporteAereo(ByRef bdsTransporteAereo As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            ' At most one air header per invoice, written only when TransporteAereo is present.
            If CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing Then
                ' No row_guid is set. The air table gets no details here, and its only link to the
                ' complement is ParentCpGuid.
                Dim drTranspAereo = bdsTransporteAereo.HeaderTable.NewRow()
                drTranspAereo.BeginEdit()
                drTranspAereo("ParentCpGuid") = id
                drTranspAereo("ComprobanteId") = ComprobanteId
                drTranspAereo("PermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.PermSCT
                drTranspAereo("RFCTransportista") = CartaporteInfo.Mercancias.TransporteAereo.RFCTransportista
                drTranspAereo("CodigoTransportista") = CartaporteInfo.Mercancias.TransporteAereo.CodigoTransportista
                drTranspAereo("ResidenciaFiscalTransportista") = CartaporteInfo.Mercancias.TransporteAereo.ResidenciaFiscalTranspor
                drTranspAereo("RFCEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.RFCEmbarcador
                drTranspAereo("ResidenciaFiscalEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc
                drTranspAereo("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.NumPermisoSCT
                drTranspAereo("MatriculaAeronave") = CartaporteInfo.Mercancias.TransporteAereo.MatriculaAeronave
                drTranspAereo("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteAereo.NombreAseg
                drTranspAereo("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteAereo.NumPolizaSeguro
                drTranspAereo("NumeroGuia") = CartaporteInfo.Mercancias.TransporteAereo.NumeroGuia
                drTranspAereo("LugarContrato") = CartaporteInfo.Mercancias.TransporteAereo.LugarContrato
                drTranspAereo("NombreTransportista") = CartaporteInfo.Mercancias.TransporteAereo.NombreTransportista
                drTranspAereo("NumRegIdTribTransportista") = CartaporteInfo.Mercancias.TransporteAereo.NumRegIdTribTranspor
                drTranspAereo("NombreEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NombreEmbarcador
                drTranspAereo("NumRegIdTribEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NumRegIdTribEmbarc
                drTranspAereo.EndEdit()
                bdsTransporteAereo.HeaderTable.Rows.Add(drTranspAereo)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The 2.0 air parser writes fewer columns than 1.0. It leaves out the carrier's RFC, name, tax
    ''' residence and foreign tax id.
    ''' </summary>
    Private Sub ParseToDataTableTransporteAereo20(ByRef bdsTransporteAereo As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Same message-only rethrow as the 1.0 air parser.
        Try
            If CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing Then
                Dim drTranspAereo = bdsTransporteAereo.HeaderTable.NewRow()
                drTranspAereo.BeginEdit()
                drTranspAereo("ParentCpGuid") = id
                drTranspAereo("ComprobanteId") = ComprobanteId
                drTranspAereo("PermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.PermSCT
                drTranspAereo("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.NumPermisoSCT
                drTranspAereo("MatriculaAeronave") = CartaporteInfo.Mercancias.TransporteAereo.MatriculaAeronave
                drTranspAereo("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteAereo.NombreAseg
                drTranspAereo("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteAereo.NumPolizaSeguro
                drTranspAereo("NumeroGuia") = CartaporteInfo.Mercancias.TransporteAereo.NumeroGuia
                drTranspAereo("LugarContrato") = CartaporteInfo.Mercancias.TransporteAereo.LugarContrato
                ' CodigoTransportista is the one carrier column that both versions write.
                drTranspAereo("CodigoTransportista") = CartaporteInfo.Mercancias.TransporteAereo.CodigoTransportista
                drTranspAereo("RFCEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.RFCEmbarcador
                drTranspAereo("NumRegIdTribEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NumRegIdTribEmbarc
                drTranspAereo("ResidenciaFiscalEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc
                drTranspAereo("NombreEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NombreEmbarcador
                drTranspAereo.EndEdit()
                bdsTransporteAereo.HeaderTable.Rows.Add(drTranspAereo)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the 1.0 road header and its trailer detail rows. IdentificacionVehicular is read
    ''' without a null check, so a missing node throws and the caller discards the invoice.
    ''' </summary>
    Private Sub ParseToDataTableTransporteFederal(ByRef bdsAutoTransporteFederal As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            ' Only the 1.0 AutotransporteFederal node is read here. The 2.0 parser reads
            ' Autotransporte.
            If CartaporteInfo.Mercancias.AutotransporteFederal IsNot Nothing Then
                ' The guid ties the trailer rows to this header and is not used outside this
                ' method.
                Dim row_guid = System.Guid.NewGuid().ToString()
                Dim drAutoTransporteFederal = bdsAutoTransporteFederal.HeaderTable.NewRow()

                drAutoTransporteFederal.BeginEdit()
                drAutoTransporteFederal("ParentCpGuid") = id
                drAutoTransporteFederal("row_guid") = row_guid
                drAutoTransporteFederal("ComprobanteId") = ComprobanteId
                drAutoTransporteFederal("PermisoSCT") = CartaporteInfo.Mercancias.AutotransporteFederal.PermSCT
                drAutoTransporteFederal("NumPermisoSCT") = CartaporteInfo.Mercancias.AutotransporteFederal.NumPermisoSCT
                drAutoTransporteFederal("NumPolizaSeguro") = CartaporteInfo.Mercancias.AutotransporteFederal.NumPolizaSeguro
                drAutoTransporteFederal("NombreAseguradora") = CartaporteInfo.Mercancias.AutotransporteFederal.NombreAseg
                ' IdentificacionVehicular is read three times without a check. When the node is
                ' missing, the first of these reads throws.
                drAutoTransporteFederal("ConfigVehicular") = CartaporteInfo.Mercancias.AutotransporteFederal.IdentificacionVehicular.ConfigVehicular
                drAutoTransporteFederal("PlacaVM") = CartaporteInfo.Mercancias.AutotransporteFederal.IdentificacionVehicular.PlacaVM
                drAutoTransporteFederal("AnioModeloVM") = CartaporteInfo.Mercancias.AutotransporteFederal.IdentificacionVehicular.AnioModeloVM
                drAutoTransporteFederal.EndEdit()
                bdsAutoTransporteFederal.HeaderTable.Rows.Add(drAutoTransporteFederal)

                ' Without Remolques, the header has no trailer rows.
                If CartaporteInfo.Mercancias.AutotransporteFederal.Remolques IsNot Nothing Then
                    For Each remolque In CartaporteInfo.Mercancias.AutotransporteFederal.Remolques
                        Dim drAutoTransporteFederalRemolque = bdsAutoTransporteFederal.DetailsTable.NewRow()

                        drAutoTransporteFederalRemolque.BeginEdit()
                        drAutoTransporteFederalRemolque("Placa") = remolque.Placa
                        drAutoTransporteFederalRemolque("SubTipoRemolque") = remolque.SubTipoRem
                        drAutoTransporteFederalRemolque("parent_row_guid") = row_guid
                        drAutoTransporteFederalRemolque.EndEdit()
                        bdsAutoTransporteFederal.DetailsTable.Rows.Add(drAutoTransporteFederalRemolque)
                    Next
                End If


            End If
        Catch ex As Exception
            ' Only the message survives the rethrow.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the 2.0 road header. Insurance data comes from the Seguros node. Both Seguros and
    ''' IdentificacionVehicular are read without null checks.
    ''' </summary>
    Private Sub ParseToDataTableAutoTransporte20(ByRef bdsAutoTransporteFederal As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Same message-only rethrow as the 1.0 road parser.
        Try
            ' Only the 2.0 Autotransporte node is checked. Without it, no road rows are written
            ' for the invoice.
            If CartaporteInfo.Mercancias.Autotransporte IsNot Nothing Then
                ' As in 1.0, this guid links the trailers to their header.
                Dim row_guid = System.Guid.NewGuid().ToString()
                Dim drAutoTransporteFederal = bdsAutoTransporteFederal.HeaderTable.NewRow()

                drAutoTransporteFederal.BeginEdit()
                drAutoTransporteFederal("ParentCpGuid") = id
                drAutoTransporteFederal("row_guid") = row_guid
                drAutoTransporteFederal("ComprobanteId") = ComprobanteId
                drAutoTransporteFederal("PermisoSCT") = CartaporteInfo.Mercancias.Autotransporte.PermSCT
                drAutoTransporteFederal("NumPermisoSCT") = CartaporteInfo.Mercancias.Autotransporte.NumPermisoSCT
                ' The civil-liability insurer and policy go into the same NombreAseguradora and
                ' NumPolizaSeguro columns that 1.0 uses for its single insurer.
                drAutoTransporteFederal("NombreAseguradora") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraRespCivil
                drAutoTransporteFederal("NumPolizaSeguro") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaRespCivil
                ' The environmental and cargo insurers and policies have their own columns, which
                ' the 1.0 road parser never fills.
                drAutoTransporteFederal("AseguraMedAmbiente") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente
                drAutoTransporteFederal("PolizaMedAmbiente") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente
                drAutoTransporteFederal("AseguraCarga") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraCarga
                drAutoTransporteFederal("PolizaCarga") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaCarga
                ' PrimaSeguro is written only when it is not blank. A blank premium leaves the
                ' column unset instead of writing an empty string into it.
                If (Not String.IsNullOrWhiteSpace(CartaporteInfo.Mercancias.Autotransporte.Seguros.PrimaSeguro)) Then drAutoTransporteFederal("PrimaSeguro") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PrimaSeguro
                drAutoTransporteFederal("ConfigVehicular") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular
                drAutoTransporteFederal("PlacaVM") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM
                drAutoTransporteFederal("AnioModeloVM") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM
                drAutoTransporteFederal.EndEdit()
                bdsAutoTransporteFederal.HeaderTable.Rows.Add(drAutoTransporteFederal)

                ' Without Remolques, the 2.0 header is kept with no trailer rows.
                If CartaporteInfo.Mercancias.Autotransporte.Remolques IsNot Nothing Then
                    For Each remolque In CartaporteInfo.Mercancias.Autotransporte.Remolques
                        Dim drAutoTransporteFederalRemolque = bdsAutoTransporteFederal.DetailsTable.NewRow()

                        drAutoTransporteFederalRemolque.BeginEdit()
                        drAutoTransporteFederalRemolque("Placa") = remolque.Placa
                        drAutoTransporteFederalRemolque("SubTipoRemolque") = remolque.SubTipoRem
                        drAutoTransporteFederalRemolque("parent_row_guid") = row_guid
                        drAutoTransporteFederalRemolque.EndEdit()
                        bdsAutoTransporteFederal.DetailsTable.Rows.Add(drAutoTransporteFederalRemolque)
                    Next
                End If


            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one row per 1.0 owner. DomicilioEspecificado records whether an address was present,
    ''' and the address columns are filled only in that case.
    ''' </summary>
    Private Sub ParseToDataTablePropietario(ByRef bdsPropietario As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            ' FiguraTransporte itself is dereferenced without a check. In ProcesImport the 1.0
            ' header parser runs first and reads the same node, so a complement lacking it has
            ' already failed before this point.
            If CartaporteInfo.FiguraTransporte.Propietario IsNot Nothing Then
                For Each propietario In CartaporteInfo.FiguraTransporte.Propietario
                    Dim drPropietario = bdsPropietario.HeaderTable.NewRow()
                    drPropietario.BeginEdit()
                    drPropietario("ParentCpGuid") = id
                    drPropietario("ComprobanteId") = ComprobanteId
                    drPropietario("RFC") = propietario.RFCPropietario
                    drPropietario("ResidenciaFiscal") = propietario.ResidenciaFiscalPropietario
                    drPropietario("Nombre") = propietario.NombrePropietario
                    drPropietario("NumRegIdTrib") = propietario.NumRegIdTribPropietario
                    ' The same Extranjero rule as the other party tables: any non-blank
                    ' NumRegIdTribPropietario marks the owner as foreign.
                    drPropietario("Extranjero") = Not String.IsNullOrWhiteSpace(propietario.NumRegIdTribPropietario)
                    drPropietario("DomicilioEspecificado") = propietario.Domicilio IsNot Nothing
                    If propietario.Domicilio IsNot Nothing Then
                        drPropietario("Pais") = propietario.Domicilio.Pais
                        drPropietario("Calle") = propietario.Domicilio.Calle
                        drPropietario("NumeroExterior") = propietario.Domicilio.NumeroExterior
                        drPropietario("NumeroInterior") = propietario.Domicilio.NumeroInterior
                        drPropietario("Colonia") = propietario.Domicilio.Colonia
                        drPropietario("Localidad") = propietario.Domicilio.Localidad
                        drPropietario("Referencia") = propietario.Domicilio.Referencia
                        drPropietario("Municipio") = propietario.Domicilio.Municipio
                        drPropietario("Estado") = propietario.Domicilio.Estado
                        drPropietario("CodigoPostal") = propietario.Domicilio.CodigoPostal
                    End If
                    drPropietario.EndEdit()
                    ' The 1.0 owner row has no row_guid and no detail rows. Its only link is
                    ' ParentCpGuid.
                    bdsPropietario.HeaderTable.Rows.Add(drPropietario)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 2.0 owners come from the shared FiguraTransporte list. Only figures with TipoFigura "02" are
    ''' written here; "01", "03" and "04" are taken by the operator, lessee and notified parsers.
    ''' </summary>
    Private Sub ParseToDataTablePropietario20(ByRef bdsPropietario As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            ' A 2.0 complement without FiguraTransporte writes no owners and raises no error.
            If CartaporteInfo.FiguraTransporte IsNot Nothing Then
                For Each figura In CartaporteInfo.FiguraTransporte
                    ' The match is an exact string comparison, so a code written as "2" is not
                    ' treated as an owner.
                    If figura.TipoFigura = "02" Then
                        Dim drPropietario = bdsPropietario.HeaderTable.NewRow()
                        ' A row_guid is needed here because 2.0 owners can carry PartesTransporte
                        ' detail rows.
                        Dim row_guid As String = System.Guid.NewGuid().ToString()
                        drPropietario.BeginEdit()
                        drPropietario("ParentCpGuid") = id
                        drPropietario("row_guid") = row_guid
                        drPropietario("ComprobanteId") = ComprobanteId
                        drPropietario("RFC") = figura.RFCFigura
                        drPropietario("ResidenciaFiscal") = figura.ResidenciaFiscalFigura
                        drPropietario("Nombre") = figura.NombreFigura
                        drPropietario("NumRegIdTrib") = figura.NumRegIdTribFigura
                        drPropietario("Extranjero") = Not String.IsNullOrWhiteSpace(figura.NumRegIdTribFigura)
                        If figura.Domicilio IsNot Nothing Then
                            drPropietario("Pais") = figura.Domicilio.Pais
                            drPropietario("Calle") = figura.Domicilio.Calle
                            drPropietario("NumeroExterior") = figura.Domicilio.NumeroExterior
                            drPropietario("NumeroInterior") = figura.Domicilio.NumeroInterior
                            drPropietario("Colonia") = figura.Domicilio.Colonia
                            drPropietario("Localidad") = figura.Domicilio.Localidad
                            drPropietario("Referencia") = figura.Domicilio.Referencia
                            drPropietario("Municipio") = figura.Domicilio.Municipio
                            drPropietario("Estado") = figura.Domicilio.Estado
                            drPropietario("CodigoPostal") = figura.Domicilio.CodigoPostal
                        End If
                        ' The row is closed for editing but still detached at this point.
                        drPropietario.EndEdit()
                        ' The PartesTransporte detail rows are added before their header is added.
                        ' Both use the same row_guid, so the order between the two tables does not
                        ' break the link.
                        If figura.PartesTransporte IsNot Nothing Then
                            For Each ParteTransporte In figura.PartesTransporte
                                Dim drPropietarioPartesTransporte = bdsPropietario.DetailsTable.NewRow()

                                drPropietarioPartesTransporte.BeginEdit()
                                drPropietarioPartesTransporte("parent_row_guid") = row_guid
                                drPropietarioPartesTransporte("ParteTransporteDet") = ParteTransporte.ParteTransporte
                                drPropietarioPartesTransporte.EndEdit()
                                bdsPropietario.DetailsTable.Rows.Add(drPropietarioPartesTransporte)
                            Next
                        End If
                        ' Because the header is added last, a throw inside the parts loop leaves
                        ' no header row for this figure in HeaderTable.
                        bdsPropietario.HeaderTable.Rows.Add(drPropietario)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Only the message survives the rethrow.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first element of Operadores is read. An invoice without Operadores adds no rows.
    ''' </summary>
    Private Sub ParseToDataTableOperador(ByRef bdsOperador As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            ' The ?. operator gives Nothing when Operadores is Nothing, and FirstOrDefault gives
            ' Nothing for an empty array. Both cases skip the block.
            If CartaporteInfo.FiguraTransporte.Operadores?.FirstOrDefault() IsNot Nothing Then
                ' Operadores(0) is itself enumerated, one row per entry. If Operadores holds two
                ' groups of 2 and 3 operators, 2 rows are written.
                For Each Operador In CartaporteInfo.FiguraTransporte.Operadores(0)
                    Dim drOperador = bdsOperador.HeaderTable.NewRow()
                    ' Each 1.0 operator gets a row_guid, although this method writes no detail
                    ' rows for it.
                    Dim row_guid As String = System.Guid.NewGuid().ToString()
                    drOperador.BeginEdit()
                    drOperador("ParentCpGuid") = id
                    drOperador("row_guid") = row_guid
                    drOperador("ComprobanteId") = ComprobanteId
                    drOperador("RFC") = Operador.RFCOperador
                    drOperador("ResidenciaFiscal") = Operador.ResidenciaFiscalOperador
                    drOperador("Nombre") = Operador.NombreOperador
                    drOperador("NumRegIdTrib") = Operador.NumRegIdTribOperador
                    ' NumLicencia is a column only the operator tables fill.
                    drOperador("NumLicencia") = Operador.NumLicencia
                    drOperador("Extranjero") = Not String.IsNullOrWhiteSpace(Operador.NumRegIdTribOperador)
                    drOperador("DomicilioEspecificado") = Operador.Domicilio IsNot Nothing
                    If Operador.Domicilio IsNot Nothing Then
                        drOperador("Pais") = Operador.Domicilio.Pais
                        drOperador("Calle") = Operador.Domicilio.Calle
                        drOperador("NumeroExterior") = Operador.Domicilio.NumeroExterior
                        drOperador("NumeroInterior") = Operador.Domicilio.NumeroInterior
                        drOperador("Colonia") = Operador.Domicilio.Colonia
                        drOperador("Localidad") = Operador.Domicilio.Localidad
                        drOperador("Referencia") = Operador.Domicilio.Referencia
                        drOperador("Municipio") = Operador.Domicilio.Municipio
                        drOperador("Estado") = Operador.Domicilio.Estado
                        drOperador("CodigoPostal") = Operador.Domicilio.CodigoPostal
                    End If
                    drOperador.EndEdit()
                    bdsOperador.HeaderTable.Rows.Add(drOperador)
                Next
            End If
        Catch ex As Exception
            ' Only the message survives the rethrow.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the 2.0 operators: figures with TipoFigura "01", including their licence number.
    ''' </summary>
    Private Sub ParseToDataTableOperador20(ByRef bdsOperador As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            If CartaporteInfo.FiguraTransporte IsNot Nothing Then
                For Each figura In CartaporteInfo.FiguraTransporte
                    ' Only figures with code "01" are taken here. The owner, lessee and notified
                    ' parsers scan the same list again, each for its own code.
                    If figura.TipoFigura = "01" Then
                        Dim drOperador = bdsOperador.HeaderTable.NewRow()
                        ' A row_guid is set although no operator detail rows are written here.
                        Dim row_guid As String = System.Guid.NewGuid().ToString()

                        drOperador.BeginEdit()
                        drOperador("ParentCpGuid") = id
                        drOperador("row_guid") = row_guid
                        drOperador("ComprobanteId") = ComprobanteId
                        drOperador("RFC") = figura.RFCFigura
                        drOperador("ResidenciaFiscal") = figura.ResidenciaFiscalFigura
                        drOperador("Nombre") = figura.NombreFigura
                        drOperador("NumRegIdTrib") = figura.NumRegIdTribFigura
                        drOperador("NumLicencia") = figura.NumLicencia
                        drOperador("Extranjero") = Not String.IsNullOrWhiteSpace(figura.NumRegIdTribFigura)
                        If figura.Domicilio IsNot Nothing Then
                            drOperador("Pais") = figura.Domicilio.Pais
                            drOperador("Calle") = figura.Domicilio.Calle
                            drOperador("NumeroExterior") = figura.Domicilio.NumeroExterior
                            drOperador("NumeroInterior") = figura.Domicilio.NumeroInterior
                            drOperador("Colonia") = figura.Domicilio.Colonia
                            drOperador("Localidad") = figura.Domicilio.Localidad
                            drOperador("Referencia") = figura.Domicilio.Referencia
                            drOperador("Municipio") = figura.Domicilio.Municipio
                            drOperador("Estado") = figura.Domicilio.Estado
                            drOperador("CodigoPostal") = figura.Domicilio.CodigoPostal
                        End If
                        drOperador.EndEdit()
                        bdsOperador.HeaderTable.Rows.Add(drOperador)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Only the message survives the rethrow.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one row per 1.0 notified party, with DomicilioEspecificado set from whether an
    ''' address is present.
    ''' </summary>
    Private Sub ParseToDataTableNotificado(ByRef bdsNotificado As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        ' Only the message is rethrown, with no prefix.
        Try
            ' As in the owner parser, FiguraTransporte itself is read without a check. An absent
            ' Notificado array writes no rows.
            If CartaporteInfo.FiguraTransporte.Notificado IsNot Nothing Then
                For Each Notificado In CartaporteInfo.FiguraTransporte.Notificado
                    Dim drNotificado = bdsNotificado.HeaderTable.NewRow()
                    drNotificado.BeginEdit()
                    drNotificado("ParentCpGuid") = id
                    drNotificado("ComprobanteId") = ComprobanteId
                    drNotificado("RFC") = Notificado.RFCNotificado
                    drNotificado("ResidenciaFiscal") = Notificado.ResidenciaFiscalNotificado
                    drNotificado("Nombre") = Notificado.NombreNotificado
                    drNotificado("NumRegIdTrib") = Notificado.NumRegIdTribNotificado
                    drNotificado("Extranjero") = Not String.IsNullOrWhiteSpace(Notificado.NumRegIdTribNotificado)
                    drNotificado("DomicilioEspecificado") = Notificado.Domicilio IsNot Nothing
                    If Notificado.Domicilio IsNot Nothing Then
                        drNotificado("Pais") = Notificado.Domicilio.Pais
                        drNotificado("Calle") = Notificado.Domicilio.Calle
                        drNotificado("NumeroExterior") = Notificado.Domicilio.NumeroExterior
                        drNotificado("NumeroInterior") = Notificado.Domicilio.NumeroInterior
                        drNotificado("Colonia") = Notificado.Domicilio.Colonia
                        drNotificado("Localidad") = Notificado.Domicilio.Localidad
                        drNotificado("Referencia") = Notificado.Domicilio.Referencia
                        drNotificado("Municipio") = Notificado.Domicilio.Municipio
                        drNotificado("Estado") = Notificado.Domicilio.Estado
                        drNotificado("CodigoPostal") = Notificado.Domicilio.CodigoPostal
                    End If
                    drNotificado.EndEdit()
                    ' No row_guid is set. Notified rows link to the complement only through
                    ' ParentCpGuid.
                    bdsNotificado.HeaderTable.Rows.Add(drNotificado)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the 2.0 notified parties: figures with TipoFigura "04". No row_guid is set and no
    ''' detail rows are written.
    ''' </summary>
    Private Sub ParseToDataTableNotificado20(ByRef bdsNotificado As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            If CartaporteInfo.FiguraTransporte IsNot Nothing Then
                For Each figura In CartaporteInfo.FiguraTransporte
                    ' An exact match on "04". Figures with any other code are skipped by this
                    ' parser.
                    If figura.TipoFigura = "04" Then
                        Dim drNotificado = bdsNotificado.HeaderTable.NewRow()
                        drNotificado.BeginEdit()
                        drNotificado("ParentCpGuid") = id
                        drNotificado("ComprobanteId") = ComprobanteId
                        drNotificado("RFC") = figura.RFCFigura
                        drNotificado("ResidenciaFiscal") = figura.ResidenciaFiscalFigura
                        drNotificado("Nombre") = figura.NombreFigura
                        drNotificado("NumRegIdTrib") = figura.NumRegIdTribFigura
                        drNotificado("Extranjero") = Not String.IsNullOrWhiteSpace(figura.NumRegIdTribFigura)
                        If figura.Domicilio IsNot Nothing Then
                            drNotificado("Pais") = figura.Domicilio.Pais
                            drNotificado("Calle") = figura.Domicilio.Calle
                            drNotificado("NumeroExterior") = figura.Domicilio.NumeroExterior
                            drNotificado("NumeroInterior") = figura.Domicilio.NumeroInterior
                            drNotificado("Colonia") = figura.Domicilio.Colonia
                            drNotificado("Localidad") = figura.Domicilio.Localidad
                            drNotificado("Referencia") = figura.Domicilio.Referencia
                            drNotificado("Municipio") = figura.Domicilio.Municipio
                            drNotificado("Estado") = figura.Domicilio.Estado
                            drNotificado("CodigoPostal") = figura.Domicilio.CodigoPostal
                        End If
                        drNotificado.EndEdit()
                        bdsNotificado.HeaderTable.Rows.Add(drNotificado)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Only the message survives the rethrow.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one row per 1.0 lessee, with the same column layout as the notified parties.
    ''' </summary>
    Private Sub ParseToDataTableArrendatario(ByRef bdsArrendatario As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            ' FiguraTransporte is read without a check. An absent Arrendatario array writes no
            ' rows.
            If CartaporteInfo.FiguraTransporte.Arrendatario IsNot Nothing Then
                For Each arrendatario In CartaporteInfo.FiguraTransporte.Arrendatario
                    Dim drArrendatario = bdsArrendatario.HeaderTable.NewRow()
                    drArrendatario.BeginEdit()
                    drArrendatario("ParentCpGuid") = id
                    drArrendatario("ComprobanteId") = ComprobanteId
                    drArrendatario("RFC") = arrendatario.RFCArrendatario
                    drArrendatario("ResidenciaFiscal") = arrendatario.ResidenciaFiscalArrendatario
                    drArrendatario("Nombre") = arrendatario.NombreArrendatario
                    drArrendatario("NumRegIdTrib") = arrendatario.NumRegIdTribArrendatario
                    drArrendatario("Extranjero") = Not String.IsNullOrWhiteSpace(arrendatario.NumRegIdTribArrendatario)
                    ' True when an address node is present, even if all its fields are empty.
                    drArrendatario("DomicilioEspecificado") = arrendatario.Domicilio IsNot Nothing
                    If arrendatario.Domicilio IsNot Nothing Then
                        drArrendatario("Pais") = arrendatario.Domicilio.Pais
                        drArrendatario("Calle") = arrendatario.Domicilio.Calle
                        drArrendatario("NumeroExterior") = arrendatario.Domicilio.NumeroExterior
                        drArrendatario("NumeroInterior") = arrendatario.Domicilio.NumeroInterior
                        drArrendatario("Colonia") = arrendatario.Domicilio.Colonia
                        drArrendatario("Localidad") = arrendatario.Domicilio.Localidad
                        drArrendatario("Referencia") = arrendatario.Domicilio.Referencia
                        drArrendatario("Municipio") = arrendatario.Domicilio.Municipio
                        drArrendatario("Estado") = arrendatario.Domicilio.Estado
                        drArrendatario("CodigoPostal") = arrendatario.Domicilio.CodigoPostal
                    End If
                    drArrendatario.EndEdit()
                    ' The 1.0 lessee row has no row_guid and no detail rows.
                    bdsArrendatario.HeaderTable.Rows.Add(drArrendatario)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the 2.0 lessees: figures with TipoFigura "03". Their PartesTransporte detail rows are
    ''' linked through the lessee's row_guid.
    ''' </summary>
    Private Sub ParseToDataTableArrendatario20(ByRef bdsArrendatario As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            If CartaporteInfo.FiguraTransporte IsNot Nothing Then
                For Each figura In CartaporteInfo.FiguraTransporte
                    ' An exact match on "03" selects the lessees.
                    If figura.TipoFigura = "03" Then
                        Dim drArrendatario = bdsArrendatario.HeaderTable.NewRow()
                        ' The guid links this lessee's PartesTransporte details to its header.
                        Dim row_guid As String = System.Guid.NewGuid().ToString()

                        drArrendatario.BeginEdit()
                        drArrendatario("ParentCpGuid") = id
                        drArrendatario("row_guid") = row_guid
                        drArrendatario("ComprobanteId") = ComprobanteId
                        drArrendatario("RFC") = figura.RFCFigura
                        drArrendatario("ResidenciaFiscal") = figura.ResidenciaFiscalFigura
                        drArrendatario("Nombre") = figura.NombreFigura
                        drArrendatario("NumRegIdTrib") = figura.NumRegIdTribFigura
                        drArrendatario("Extranjero") = Not String.IsNullOrWhiteSpace(figura.NumRegIdTribFigura)
                        If figura.Domicilio IsNot Nothing Then
                            drArrendatario("Pais") = figura.Domicilio.Pais
                            drArrendatario("Calle") = figura.Domicilio.Calle
                            drArrendatario("NumeroExterior") = figura.Domicilio.NumeroExterior
                            drArrendatario("NumeroInterior") = figura.Domicilio.NumeroInterior
                            drArrendatario("Colonia") = figura.Domicilio.Colonia
                            drArrendatario("Localidad") = figura.Domicilio.Localidad
                            drArrendatario("Referencia") = figura.Domicilio.Referencia
                            drArrendatario("Municipio") = figura.Domicilio.Municipio
                            drArrendatario("Estado") = figura.Domicilio.Estado
                            drArrendatario("CodigoPostal") = figura.Domicilio.CodigoPostal
                        End If
                        drArrendatario.EndEdit()

                        ' Without PartesTransporte, the lessee header is added with no detail
                        ' rows.
                        If figura.PartesTransporte IsNot Nothing Then
                            For Each ParteTransporte In figura.PartesTransporte
                                Dim drArrendatarioPartesTransporte = bdsArrendatario.DetailsTable.NewRow()

                                drArrendatarioPartesTransporte.BeginEdit()
                                drArrendatarioPartesTransporte("parent_row_guid") = row_guid
                                drArrendatarioPartesTransporte("ParteTransporteDet") = ParteTransporte.ParteTransporte
                                drArrendatarioPartesTransporte.EndEdit()
                                bdsArrendatario.DetailsTable.Rows.Add(drArrendatarioPartesTransporte)
                            Next
                        End If
                        ' As with owners, the header is added last, so a throw in the parts loop
                        ' leaves no header for this figure.
                        bdsArrendatario.HeaderTable.Rows.Add(drArrendatario)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Only the message survives the rethrow.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the header rows whose column equals id. Select returns a separate array, so removing
    ''' rows inside the loop does not disturb the iteration. The column must exist on the table, or
    ''' Select raises.
    ''' </summary>
    Private Sub Descartar(bds As CLS_BookDataset, id As String, column As String)
        ' The filter quotes id as a literal. For a numeric column such as ComprobanteId, the
        ' expression engine converts the quoted text to the column's type, so
        ' "ComprobanteId='150'" matches 150. With no match, Select returns an empty array and
        ' nothing is removed.
        For Each drFilter As DataRow In bds.HeaderTable.Select(String.Format("{0}='{1}'", column, id))
            ' Rows.Remove detaches the row instead of marking it Deleted, so a later Update sends
            ' nothing for a removed row.
            bds.HeaderTable.Rows.Remove(drFilter)
        Next

    End Sub


    ''' <summary>
    ''' Runs one import batch for a module. It fetches pending invoice XML, parses 1.0 or 2.0
    ''' complements into in-memory tables, links the children to their parents and saves everything
    ''' in one transaction. It then calls the module's control update. The result carries the
    ''' fetched row count, the UUIDs that failed to parse, and ERROR with a message when the batch
    ''' itself failed.
    ''' </summary>
    Private Function ProcesImport(Modulo As eModuleName) As CLS_ImportResult_Info
        ' The work runs on a pool task, and this method blocks on it. The lambda catches its own
        ' exceptions, so failures arrive as ResultType ERROR rather than as an exception from
        ' Wait.
        Dim result = Task.Factory.StartNew(Function()

                                               ' A new result object is created for each batch, so
                                               ' TotalRegisters and Unprocessed start fresh on
                                               ' every pass.
                                               Dim oResult As New CLS_ImportResult_Info
                                               ' SUCCESS is the default. Only the outer catch of
                                               ' this task changes it.
                                               oResult.ResultType = CLS_ImportResult_Info.eResultType.SUCCESS
                                               Try
                                                   ' The variables are declared as the base types, so
                                                   ' one parsing and saving path works with whichever
                                                   ' module family the Select picks.
                                                   Dim bllComplemento As CartaPorteCore.BusinessLayer.CLS_ComplementoCartaPorte_BAL = Nothing
                                                   Dim bllCartaPorteUbicacion As CartaPorteCore.BusinessLayer.CLS_CartaPorteUbicacion_BAL = Nothing
                                                   Dim bllCartaPorteTranspMaritimo As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteMaritimo_BAL = Nothing
                                                   Dim bllCartaPorteTranspFerroviario As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviario_BAL = Nothing
                                                   Dim bllCartaPorteTranspFerroviarioCarro As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviarioCarro_BAL = Nothing
                                                   Dim bllCartaPorteTranspAereo As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteAereo_BAL = Nothing
                                                   Dim bllCartaPortePropietario As CartaPorteCore.BusinessLayer.CLS_CartaPortePropietario_BAL = Nothing
                                                   Dim bllCartaPorteOperador As CartaPorteCore.BusinessLayer.CLS_CartaPorteOperador_BAL = Nothing
                                                   Dim bllCartaPorteNotificado As CartaPorteCore.BusinessLayer.CLS_CartaPorteNotificado_BAL = Nothing
                                                   Dim bllCartaPorteMercancia As CartaPorteCore.BusinessLayer.CLS_CartaPorteMercancia_BAL = Nothing
                                                   Dim bllCartaPorteAutoTransporteFederal As CartaPorteCore.BusinessLayer.CLS_CartaPorteAutoTransporteFederal_BAL = Nothing
                                                   Dim bllCartaPorteArrendatario As CartaPorteCore.BusinessLayer.CLS_CartaPorteArrendatario_BAL = Nothing
                                                   Dim bllCartaPortePedimento As CartaPorteCore.BusinessLayer.CLS_CartaPortePedimento_BAL = Nothing
                                                   Dim bllGuiasIdentificacion As CartaPorteCore.BusinessLayer.CLS_CartaPorteGuiaIdentificacion_BAL = Nothing

                                                   ' Each module gets its own family of BAL classes.
                                                   ' Any module other than these three throws, and the
                                                   ' catch below turns that into an ERROR result.
                                                   Select Case Modulo
                                                       ' AUDITANET uses the SAT family, GUARDATA the GDT
                                                       ' family and VALIDANET the VAL family. The suffix
                                                       ' matches the complement book names checked in
                                                       ' ValidExistBook.
                                                       Case eModuleName.AUDITANET
                                                           bllComplemento = New CLS_ComplementoCartaPorteSAT_BAL()
                                                           bllCartaPorteUbicacion = New CLS_CartaporteUbicacionSAT_BAL()
                                                           bllCartaPorteTranspMaritimo = New CLS_CartaPorteTransporteMaritimoSAT_BAL()
                                                           bllCartaPorteTranspFerroviario = New CLS_CartaPorteTransporteFerroviarioSAT_BAL()
                                                           bllCartaPorteTranspFerroviarioCarro = New CLS_CartaPorteTransporteFerroviarioCarroSAT_BAL()
                                                           bllCartaPorteTranspAereo = New CLS_CartaPorteTransporteAereoSAT_BAL()
                                                           bllCartaPortePropietario = New CLS_CartaPortePropietarioSAT_BAL()
                                                           bllCartaPorteOperador = New CLS_CartaPorteOperadorSAT_BAL()
                                                           bllCartaPorteNotificado = New CLS_CartaPorteNotificadoSAT_BAL()
                                                           bllCartaPorteMercancia = New CLS_CartaPorteMercanciaSAT_BAL()
                                                           bllCartaPorteAutoTransporteFederal = New CLS_CartaPorteAutoTransporteFederalSAT_BAL()
                                                           bllCartaPorteArrendatario = New CLS_CartaPorteArrendatarioSAT_BAL()
                                                           bllCartaPortePedimento = New CLS_CartaPortePedimentoSAT_BAL()
                                                           bllGuiasIdentificacion = New CLS_CartaPorteGuiaIdentificacionSAT_BAL
                                                       Case eModuleName.GUARDATA
                                                           bllComplemento = New CLS_ComplementoCartaPorteGDT_BAL()
                                                           bllCartaPorteUbicacion = New CLS_CartaporteUbicacionGDT_BAL()
                                                           bllCartaPorteTranspMaritimo = New CLS_CartaPorteTransporteMaritimoGDT_BAL()
                                                           bllCartaPorteTranspFerroviario = New CLS_CartaPorteTransporteFerroviarioGDT_BAL()
                                                           bllCartaPorteTranspFerroviarioCarro = New CLS_CartaPorteTransporteFerroviarioCarroGDT_BAL()
                                                           bllCartaPorteTranspAereo = New CLS_CartaPorteTransporteAereoGDT_BAL()
                                                           bllCartaPortePropietario = New CLS_CartaPortePropietarioGDT_BAL()
                                                           bllCartaPorteOperador = New CLS_CartaPorteOperadorGDT_BAL()
                                                           bllCartaPorteNotificado = New CLS_CartaPorteNotificadoGDT_BAL()
                                                           bllCartaPorteMercancia = New CLS_CartaPorteMercanciaGDT_BAL()
                                                           bllCartaPorteAutoTransporteFederal = New CLS_CartaPorteAutoTransporteFederalGDT_BAL()
                                                           bllCartaPorteArrendatario = New CLS_CartaPorteArrendatarioGDT_BAL()
                                                           bllCartaPortePedimento = New CLS_CartaPortePedimentoGDT_BAL()
                                                           bllGuiasIdentificacion = New CLS_CartaPorteGuiaIdentificacionGDT_BAL
                                                       Case eModuleName.VALIDANET
                                                           bllComplemento = New CLS_ComplementoCartaPorteVAL_BAL()
                                                           bllCartaPorteUbicacion = New CLS_CartaporteUbicacionVAL_BAL()
                                                           bllCartaPorteTranspMaritimo = New CLS_CartaPorteTransporteMaritimoVAL_BAL()
                                                           bllCartaPorteTranspFerroviario = New CLS_CartaPorteTransporteFerroviarioVAL_BAL()
                                                           bllCartaPorteTranspFerroviarioCarro = New CLS_CartaPorteTransporteFerroviarioCarroVAL_BAL()
                                                           bllCartaPorteTranspAereo = New CLS_CartaPorteTransporteAereoVAL_BAL()
                                                           bllCartaPortePropietario = New CLS_CartaPortePropietarioVAL_BAL()
                                                           bllCartaPorteOperador = New CLS_CartaPorteOperadorVAL_BAL()
                                                           bllCartaPorteNotificado = New CLS_CartaPorteNotificadoVAL_BAL()
                                                           bllCartaPorteMercancia = New CLS_CartaPorteMercanciaVAL_BAL()
                                                           bllCartaPorteAutoTransporteFederal = New CLS_CartaPorteAutoTransporteFederalVAL_BAL()
                                                           bllCartaPorteArrendatario = New CLS_CartaPorteArrendatarioVAL_BAL()
                                                           bllCartaPortePedimento = New CLS_CartaPortePedimentoVAL_BAL()
                                                           bllGuiasIdentificacion = New CLS_CartaPorteGuiaIdentificacionVAL_BAL
                                                       Case Else
                                                           ' The empty text becomes oResult.Message in the
                                                           ' catch, so this case reaches the caller with ERROR
                                                           ' and no message.
                                                           Throw New Exception("")
                                                   End Select

                                                   ' When the module's procedure does not exist, dtXML
                                                   ' stays Nothing and TotalRegisters is not set. The
                                                   ' For Each over dtXML.Rows below then raises, and
                                                   ' the outer catch returns ERROR, so ImportXML spends
                                                   ' a retry on every such pass.
                                                   Dim dtXML As DataTable = Nothing
                                                   ' The procedure name is "usp_GetXML" followed by the
                                                   ' enum name, for example usp_GetXMLVALIDANET.
                                                   ' Existence is checked before the call.
                                                   If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(String.Format("usp_GetXML{0}", Modulo.ToString())) Then
                                                       ' The fetch uses the global system connection
                                                       ' string, while the datasets below save through this
                                                       ' instance's ConnectionString property.
                                                       dtXML = LORVAVEX.PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(String.Format("usp_GetXML{0}", Modulo.ToString()), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 900)
                                                   End If
                                                   If dtXML IsNot Nothing Then
                                                       ' TotalRegisters counts every fetched row, including
                                                       ' rows that will fail to parse. ImportXML compares
                                                       ' it with the Unprocessed count.
                                                       oResult.TotalRegisters = dtXML.Rows.Count
                                                       ' An empty result returns SUCCESS with
                                                       ' TotalRegisters 0 and the message "Sin
                                                       ' Comprobantes". ImportXML reads that zero as the
                                                       ' signal to stop looping.
                                                       If dtXML.Rows.Count = 0 Then
                                                           oResult.Message = "Sin Comprobantes"
                                                           ' Returning here skips building the datasets and the
                                                           ' three summary log lines at the end.
                                                           Return oResult
                                                       End If
                                                   End If

                                                   ' One parser object serves every row of the batch.
                                                   Dim bllCartaPorte As New CFDLib.Bussines.Complementos.CLS_CartaPorte
                                                   Dim objCartaPorte As New CFDLib.Entities.Complementos.CLS_CartaPorte_Info
                                                   Dim CartaPorteInfo As New CFDLib.Entities.Complementos.CartaPorte.CartaPorte
                                                   Dim objBook As New CLS_Book
                                                   ' Book ids come from the module-specific BAL
                                                   ' instances. The same parsing code therefore fills
                                                   ' the SAT, GDT or VAL tables, depending on Modulo.
                                                   Dim MercanciasBookId As Integer = objBook.GetId(bllCartaPorteMercancia.BookName)
                                                   Dim TransportMaritimoBookId As Integer = objBook.GetId(bllCartaPorteTranspMaritimo.BookName)
                                                   Dim TransportFerroviarioBookId As Integer = objBook.GetId(bllCartaPorteTranspFerroviario.BookName)
                                                   Dim TranspFerroviarioCarroBookId As Integer = objBook.GetId(bllCartaPorteTranspFerroviarioCarro.BookName)
                                                   Dim TranspFederalBookId As Integer = objBook.GetId(bllCartaPorteAutoTransporteFederal.BookName)
                                                   Dim PropietarioBookId As Integer = objBook.GetId(bllCartaPortePropietario.BookName)
                                                   Dim OperadorBookId As Integer = objBook.GetId(bllCartaPorteOperador.BookName)
                                                   Dim NotificadoBookId As Integer = objBook.GetId(bllCartaPorteNotificado.BookName)
                                                   Dim ArrendatarioBookId As Integer = objBook.GetId(bllCartaPorteArrendatario.BookName)
                                                   Dim PedimentoBookId As Integer = objBook.GetId(bllCartaPortePedimento.BookName)
                                                   Dim GuiasIdentificacionBookId As Integer = objBook.GetId(bllGuiasIdentificacion.BookName)

                                                   ' Every dataset is opened with the filter
                                                   ' "num_doc=0" and receives this instance's
                                                   ' ConnectionString. Name-based and id-based
                                                   ' constructors are both used, and the linking code
                                                   ' below treats the results alike.
                                                   Dim bdsComplementoCartaPorte = New CLS_BookDataset(bllComplemento.BookName(), "num_doc=0") With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteUbicaciones = New CLS_BookDataset(bllCartaPorteUbicacion.BookName(), "num_doc=0") With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteMercancia = New CLS_BookDataset(MercanciasBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteTransMaritimo = New CLS_BookDataset(TransportMaritimoBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteTransFerroviario = New CLS_BookDataset(TransportFerroviarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteTransFerroviarioCarro = New CLS_BookDataset(TranspFerroviarioCarroBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteTransAereo = New CLS_BookDataset(bllCartaPorteTranspAereo.BookName(), "num_doc=0") With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteAutoTransporteFederal = New CLS_BookDataset(TranspFederalBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPortePropietario = New CLS_BookDataset(PropietarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteOperador = New CLS_BookDataset(OperadorBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteNotificado = New CLS_BookDataset(bllCartaPorteNotificado.BookName(), "num_doc=0") With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPorteArrendatario = New CLS_BookDataset(ArrendatarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsCartaPortePedimento = New CLS_BookDataset(PedimentoBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
                                                   Dim bdsGuiasIdentificacion = New CLS_BookDataset(GuiasIdentificacionBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}

                                                   ' Car headers also get a ParentCpGuid column for the
                                                   ' link to their rail header, guide and pedimento
                                                   ' headers one for the invoice guid that Descartar
                                                   ' filters on. DataTable.Select raises when a filter
                                                   ' names a column the table lacks, and in the catch
                                                   ' that would end the whole batch.
                                                   bdsCartaPorteTransFerroviarioCarro.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsGuiasIdentificacion.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPortePedimento.HeaderTable.Columns.Add("ParentCpGuid")

                                                   ' CpGuid on the complement headers is the key that
                                                   ' every ParentCpGuid in the other header tables
                                                   ' points to. It exists only for linking in memory
                                                   ' before num_doc values are known.
                                                   bdsComplementoCartaPorte.HeaderTable.Columns.Add("CpGuid")
                                                   bdsCartaPorteUbicaciones.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPorteMercancia.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPorteTransMaritimo.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPorteTransFerroviario.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPorteTransAereo.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPorteAutoTransporteFederal.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPortePropietario.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPorteOperador.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPorteNotificado.HeaderTable.Columns.Add("ParentCpGuid")
                                                   bdsCartaPorteArrendatario.HeaderTable.Columns.Add("ParentCpGuid")


                                                   ' Each XML row gets a fresh ComprobanteGuid. This
                                                   ' guid ties together all rows parsed from that
                                                   ' invoice until database ids exist. When any parser
                                                   ' throws, the catch removes every header row
                                                   ' carrying that guid, so the invoice leaves no
                                                   ' partial rows in the batch.
                                                   For Each dr As DataRow In dtXML.Rows
                                                       ' A fresh guid is made for every row, so two fetched
                                                       ' rows with the same UUID still get separate
                                                       ' in-memory keys.
                                                       Dim ComprobanteGuid = System.Guid.NewGuid().ToString()
                                                       ' Only this row's failures are caught here, so one
                                                       ' bad invoice never stops the rest of the batch.
                                                       Try

                                                           ' CFDXML carries the invoice XML. When no Carta
                                                           ' Porte complement is found, the exception sends the
                                                           ' invoice to Unprocessed and discards its rows.
                                                           objCartaPorte = bllCartaPorte.GetCartaPorte(dr("CFDXML").ToString())
                                                           If objCartaPorte Is Nothing Then Throw New Exception("No se encontró el complemento Carta Porte")
                                                           ' An invoice with a blank version produces no rows
                                                           ' and raises no error (a version other than 1.0 and
                                                           ' 2.0 fails in the Select below). It is not
                                                           ' added to Unprocessed, and the progress event still
                                                           ' fires for it.
                                                           If Not String.IsNullOrWhiteSpace(objCartaPorte.Version) Then
                                                               ' A ComprobanteId that is not a valid Int32 throws
                                                               ' here, and the invoice is counted as unprocessed
                                                               ' like any parse failure.
                                                               Dim ComprobanteId As Integer = Convert.ToInt32(dr("ComprobanteId").ToString())

                                                               ' The parsers can run in any order because all links
                                                               ' are guid strings. The order of the Update calls in
                                                               ' the save block is what decides the ids.
                                                               Select Case objCartaPorte.Version
                                                                   Case "1.0"
                                                                       ' The header parser runs first. A 1.0 complement
                                                                       ' lacking FiguraTransporte or Mercancias fails on it
                                                                       ' before any child rows are written.
                                                                       ParseToDataTableComplementoCartaPorte(bdsComplementoCartaPorte, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableCartaPorteUbicaciones(bdsCartaPorteUbicaciones, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableTransporteMaritimo(bdsCartaPorteTransMaritimo, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableTransporteFerroViario(bdsCartaPorteTransFerroviario, bdsCartaPorteTransFerroviarioCarro, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableTransporteAereo(bdsCartaPorteTransAereo, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableTransporteFederal(bdsCartaPorteAutoTransporteFederal, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableMercancias(bdsCartaPorteMercancia, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTablePropietario(bdsCartaPortePropietario, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableOperador(bdsCartaPorteOperador, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableNotificado(bdsCartaPorteNotificado, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableArrendatario(bdsCartaPorteArrendatario, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                                                   Case "2.0"
                                                                       ' The 2.0 header reads Mercancias without a check,
                                                                       ' so a complement lacking it fails before any 2.0
                                                                       ' child rows are written.
                                                                       ParseToDataTableComplementoCartaPorte20(bdsComplementoCartaPorte, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableCartaPorteUbicaciones20(bdsCartaPorteUbicaciones, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableTransporteMaritimo20(bdsCartaPorteTransMaritimo, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableTransporteFerroViario20(bdsCartaPorteTransFerroviario, bdsCartaPorteTransFerroviarioCarro, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableTransporteAereo20(bdsCartaPorteTransAereo, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableAutoTransporte20(bdsCartaPorteAutoTransporteFederal, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableMercancias20(bdsCartaPorteMercancia, bdsCartaPortePedimento, bdsGuiasIdentificacion, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTablePropietario20(bdsCartaPortePropietario, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableOperador20(bdsCartaPorteOperador, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableNotificado20(bdsCartaPorteNotificado, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                       ParseToDataTableArrendatario20(bdsCartaPorteArrendatario, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                                                   ' This message is not logged. The invoice shows up
                                                                   ' only in the Unprocessed count and list.
                                                                   Case Else : Throw New Exception("Versión de Carta Porte no soportada: " & objCartaPorte.Version)
                                                               End Select

                                                           End If

                                                           ' The progress event fires once for each invoice
                                                           ' that parsed without error. Failed invoices send no
                                                           ' event.
                                                           If callback IsNot Nothing Then
                                                               ' StepCustom "PROGRESS" is the only field set on the
                                                               ' response object that is sent.
                                                               callback.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS"})
                                                           End If
                                                       Catch xError As Exception
                                                           ' The UUID column must exist in the procedure's
                                                           ' result. An exception raised inside this catch is
                                                           ' not handled per row and ends the whole batch with
                                                           ' an ERROR result.
                                                           oResult.Unprocessed.Add(dr("UUID").ToString())
                                                           ' Removal works on the header tables only, using the
                                                           ' key column each parser wrote. Every call runs,
                                                           ' even when the parse failed before writing
                                                           ' anything, and in that case Select finds no rows.
                                                           Descartar(bdsComplementoCartaPorte, ComprobanteGuid, "CpGuid")
                                                           Descartar(bdsCartaPorteUbicaciones, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPorteTransMaritimo, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPorteTransFerroviario, ComprobanteGuid, "ParentCpGuid")
                                                           ' A car's ParentCpGuid is its rail header's row_guid;
                                                           ' the invoice's cars share its ComprobanteId.
                                                           Descartar(bdsCartaPorteTransFerroviarioCarro, dr("ComprobanteId").ToString(), "ComprobanteId")
                                                           Descartar(bdsCartaPorteTransAereo, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPorteAutoTransporteFederal, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPorteMercancia, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPortePropietario, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPorteOperador, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPorteNotificado, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPorteArrendatario, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsCartaPortePedimento, ComprobanteGuid, "ParentCpGuid")
                                                           Descartar(bdsGuiasIdentificacion, ComprobanteGuid, "ParentCpGuid")
                                                       End Try

                                                   Next

                                                   ' The save block runs only when at least one
                                                   ' complement header survived parsing. If every
                                                   ' fetched invoice failed, nothing is saved and the
                                                   ' control-table update in the Finally below is
                                                   ' skipped as well. The same invoices are therefore
                                                   ' fetched again on the next pass of ImportXML, which
                                                   ' is what its repeated-failure check counts on.
                                                   If bdsComplementoCartaPorte.HeaderTable.Rows.Count > 0 Then
                                                       ' The connection and transaction holder is created
                                                       ' and registered on SqlHelper before any Update
                                                       ' call, so the saves in this block share it.
                                                       ' CloseWithCommit or CloseWithRollBack below ends it
                                                       ' for all tables together.
                                                       Dim oCHKConnections As New CLS_CHKConnections()
                                                       ' Connections and transactions are started before
                                                       ' the holder is registered, so the first Update
                                                       ' below already runs inside the transaction.
                                                       oCHKConnections.StartConnectionsAndTransactions()
                                                       LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = oCHKConnections
                                                       Try
                                                           ' AppendAllText adds no line break, so the section
                                                           ' names run together in the log, as in "INICIANDO
                                                           ' PROCESO DE LLENADO.
                                                           ' UBICACIONESTRANSPORTEMARITIMOFerroViario...".
                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "INICIANDO PROCESO DE LLENADO. ")
                                                           ' The complement headers are saved before anything
                                                           ' else because every linking loop below reads their
                                                           ' num_doc into CartaPorteId. Saving children first,
                                                           ' or linking before this call, would give the
                                                           ' children no parent id to copy.
                                                           If bdsComplementoCartaPorte.HeaderTable.Rows.Count > 0 Then bdsComplementoCartaPorte.Update()
                                                           ' The rail headers are saved here, ahead of the
                                                           ' linking loops, because the car loop copies their
                                                           ' num_doc into TransporteFerroviarioId. They are
                                                           ' saved a second time in the insert block below,
                                                           ' once their own CartaPorteId has been filled from
                                                           ' the complement.
                                                           If bdsCartaPorteTransFerroviario.HeaderTable.Rows.Count > 0 Then bdsCartaPorteTransFerroviario.Update()
                                                           ' Pedimento and identification-guide headers are
                                                           ' saved before the goods loop so their num_doc can
                                                           ' be copied into PedimentosId and
                                                           ' GuiasIdentificacionId of the goods rows before
                                                           ' those rows are saved.
                                                           If bdsCartaPortePedimento.HeaderTable.Rows.Count > 0 Then bdsCartaPortePedimento.Update()
                                                           ' Saved just after the pedimento headers, for the
                                                           ' same reason: the goods loop needs their num_doc.
                                                           If bdsGuiasIdentificacion.HeaderTable.Rows.Count > 0 Then bdsGuiasIdentificacion.Update()

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "UBICACIONES")
                                                           ' Each location row is matched to its complement
                                                           ' through ParentCpGuid = CpGuid. No length check is
                                                           ' made here. Every remaining location row has a
                                                           ' remaining parent, because a failed invoice loses
                                                           ' its complement header and its location rows
                                                           ' together through Descartar.
                                                           For i As Integer = 0 To bdsCartaPorteUbicaciones.HeaderTable.Rows.Count - 1
                                                               ' Rows(i)("parentCpGuid") reaches the ParentCpGuid
                                                               ' column because DataRow name lookup falls back to a
                                                               ' case-insensitive match. The filter literal is
                                                               ' built from a Guid string, which contains no
                                                               ' quotes, so the expression stays well-formed.
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteUbicaciones.HeaderTable.Rows(i)("parentCpGuid")))
                                                               ' drCartaPorte(0) is read without a length check.
                                                               ' With no match, this line raises, and the catch
                                                               ' below rolls back the batch.
                                                               bdsCartaPorteUbicaciones.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "TRANSPORTEMARITIMO")
                                                           ' Maritime headers use the same CpGuid lookup, also
                                                           ' without a length check.
                                                           For i As Integer = 0 To bdsCartaPorteTransMaritimo.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteTransMaritimo.HeaderTable.Rows(i)("parentCpGuid")))
                                                               bdsCartaPorteTransMaritimo.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "FerroViario")
                                                           ' The transport, owner, operator, notified and
                                                           ' lessee loops check the match length. A row with no
                                                           ' matching complement keeps CartaPorteId unset
                                                           ' instead of failing the whole save.
                                                           For i As Integer = 0 To bdsCartaPorteTransFerroviario.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteTransFerroviario.HeaderTable.Rows(i)("parentCpGuid")))
                                                               If drCartaPorte.Length > 0 Then
                                                                   bdsCartaPorteTransFerroviario.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "Ferro viario Carro")
                                                           For i As Integer = 0 To bdsCartaPorteTransFerroviarioCarro.HeaderTable.Rows.Count - 1
                                                               ' A car row's ParentCpGuid holds the row_guid of its
                                                               ' rail header, not an invoice guid, because
                                                               ' ParseToDataTableTransporteFerroViario sets it that
                                                               ' way. The lookup therefore goes to the rail table's
                                                               ' row_guid. CartaPorteId is copied from the rail
                                                               ' row, so the rail loop above must run before this
                                                               ' one.
                                                               Dim drFerroviario() As DataRow = bdsCartaPorteTransFerroviario.HeaderTable.Select(String.Format("row_guid='{0}'", bdsCartaPorteTransFerroviarioCarro.HeaderTable.Rows(i)("parentCpGuid")))
                                                               If drFerroviario.Length > 0 Then
                                                                   ' CartaPorteId is copied from the rail row rather
                                                                   ' than from the complement. This works because the
                                                                   ' rail loop above has already filled it. With no
                                                                   ' matching rail row, both ids stay unset.
                                                                   bdsCartaPorteTransFerroviarioCarro.HeaderTable.Rows(i)("CartaPorteId") = drFerroviario(0)("CartaPorteId")
                                                                   bdsCartaPorteTransFerroviarioCarro.HeaderTable.Rows(i)("TransporteFerroviarioId") = drFerroviario(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "Aereo")
                                                           ' Air headers follow the checked pattern. A row
                                                           ' without a match keeps CartaPorteId unset.
                                                           For i As Integer = 0 To bdsCartaPorteTransAereo.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteTransAereo.HeaderTable.Rows(i)("parentCpGuid")))
                                                               If drCartaPorte.Length > 0 Then
                                                                   bdsCartaPorteTransAereo.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "Federal")
                                                           ' Road headers follow the same checked pattern as
                                                           ' air.
                                                           For i As Integer = 0 To bdsCartaPorteAutoTransporteFederal.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteAutoTransporteFederal.HeaderTable.Rows(i)("parentCpGuid")))
                                                               If drCartaPorte.Length > 0 Then
                                                                   bdsCartaPorteAutoTransporteFederal.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "Mercancias")
                                                           ' Goods rows take CartaPorteId from the complement
                                                           ' without a length check, relying on the same
                                                           ' removal rule as the locations. Pedimento and guide
                                                           ' ids are optional. A goods item without them keeps
                                                           ' PedimentosId or GuiasIdentificacionId unset.
                                                           For i As Integer = 0 To bdsCartaPorteMercancia.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteMercancia.HeaderTable.Rows(i)("parentCpGuid")))
                                                               bdsCartaPorteMercancia.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                               ' The pedimento header shares the goods item's
                                                               ' row_guid, so this Select finds the header written
                                                               ' for this item, if any.
                                                               Dim drPedimentos() As DataRow = bdsCartaPortePedimento.HeaderTable.Select(String.Format("row_guid='{0}'", bdsCartaPorteMercancia.HeaderTable.Rows(i)("row_guid")))
                                                               If drPedimentos.Length > 0 Then
                                                                   bdsCartaPorteMercancia.HeaderTable.Rows(i)("PedimentosId") = drPedimentos(0)("num_doc")
                                                               End If
                                                               ' Guide headers are found the same way, by the goods
                                                               ' item's row_guid.
                                                               Dim drGuias() As DataRow = bdsGuiasIdentificacion.HeaderTable.Select(String.Format("row_guid='{0}'", bdsCartaPorteMercancia.HeaderTable.Rows(i)("row_guid")))
                                                               If drGuias.Length > 0 Then
                                                                   bdsCartaPorteMercancia.HeaderTable.Rows(i)("GuiasIdentificacionId") = drGuias(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "Propietario")
                                                           ' The owner, operator, notified and lessee loops
                                                           ' differ only in their table. Each copies the
                                                           ' complement's num_doc when a match exists.
                                                           For i As Integer = 0 To bdsCartaPortePropietario.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPortePropietario.HeaderTable.Rows(i)("parentCpGuid")))
                                                               If drCartaPorte.Length > 0 Then
                                                                   bdsCartaPortePropietario.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "Operador")
                                                           For i As Integer = 0 To bdsCartaPorteOperador.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteOperador.HeaderTable.Rows(i)("parentCpGuid")))
                                                               If drCartaPorte.Length > 0 Then
                                                                   bdsCartaPorteOperador.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "Notificado")
                                                           For i As Integer = 0 To bdsCartaPorteNotificado.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteNotificado.HeaderTable.Rows(i)("parentCpGuid")))
                                                               If drCartaPorte.Length > 0 Then
                                                                   bdsCartaPorteNotificado.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "Arrendatario")
                                                           For i As Integer = 0 To bdsCartaPorteArrendatario.HeaderTable.Rows.Count - 1
                                                               Dim drCartaPorte() As DataRow = bdsComplementoCartaPorte.HeaderTable.Select(String.Format("CpGuid='{0}'", bdsCartaPorteArrendatario.HeaderTable.Rows(i)("parentCpGuid")))
                                                               If drCartaPorte.Length > 0 Then
                                                                   bdsCartaPorteArrendatario.HeaderTable.Rows(i)("CartaPorteId") = drCartaPorte(0)("num_doc")
                                                               End If
                                                           Next

                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "INICIANDO INSERCIONES")
                                                           ' Child tables are saved only after every id has
                                                           ' been copied in. Each Update is skipped for an
                                                           ' empty table. If any Update throws, the catch rolls
                                                           ' back everything written in this block, including
                                                           ' the complement and rail headers saved above.
                                                           If bdsCartaPorteUbicaciones.HeaderTable.Rows.Count > 0 Then bdsCartaPorteUbicaciones.Update()
                                                           If bdsCartaPorteTransMaritimo.HeaderTable.Rows.Count > 0 Then bdsCartaPorteTransMaritimo.Update()
                                                           If bdsCartaPorteTransFerroviario.HeaderTable.Rows.Count > 0 Then bdsCartaPorteTransFerroviario.Update()
                                                           If bdsCartaPorteTransFerroviarioCarro.HeaderTable.Rows.Count > 0 Then bdsCartaPorteTransFerroviarioCarro.Update()
                                                           If bdsCartaPorteTransAereo.HeaderTable.Rows.Count > 0 Then bdsCartaPorteTransAereo.Update()
                                                           If bdsCartaPorteAutoTransporteFederal.HeaderTable.Rows.Count > 0 Then bdsCartaPorteAutoTransporteFederal.Update()
                                                           ' Goods rows are saved after their PedimentosId and
                                                           ' GuiasIdentificacionId values were copied in.
                                                           If bdsCartaPorteMercancia.HeaderTable.Rows.Count > 0 Then bdsCartaPorteMercancia.Update()
                                                           If bdsCartaPortePropietario.HeaderTable.Rows.Count > 0 Then bdsCartaPortePropietario.Update()
                                                           If bdsCartaPorteOperador.HeaderTable.Rows.Count > 0 Then bdsCartaPorteOperador.Update()
                                                           If bdsCartaPorteNotificado.HeaderTable.Rows.Count > 0 Then bdsCartaPorteNotificado.Update()
                                                           If bdsCartaPorteArrendatario.HeaderTable.Rows.Count > 0 Then bdsCartaPorteArrendatario.Update()
                                                           ' One commit covers every Update in this block.
                                                           ' Nothing written above is committed before this
                                                           ' line runs.
                                                           oCHKConnections.CloseWithCommit()
                                                       Catch ex As Exception
                                                           ' The error is logged, the work is rolled back and
                                                           ' the exception is rethrown. The outer catch of the
                                                           ' task turns it into an ERROR result, and ImportXML
                                                           ' counts that against its retries.
                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), String.Format("OCURRIO UN ERROR EN EL PROCESO DE iMPORTACION: {0}", ex.Message))
                                                           ' The check reads the holder registered on
                                                           ' SqlHelper, while the rollback is called on the
                                                           ' local object created for this batch.
                                                           If LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections IsNot Nothing Then
                                                               oCHKConnections.CloseWithRollBack()
                                                           End If
                                                           ' Throw ex restarts the exception's stack trace at
                                                           ' this line. The outer catch of the task uses only
                                                           ' its message.
                                                           Throw ex
                                                       Finally
                                                           ' The Finally runs after a commit and after a
                                                           ' rollback alike, and only inside the save block.
                                                           ' The control update is called only when the
                                                           ' procedure exists for this module. Its result
                                                           ' replaces dtXML, which is not read again.
                                                           IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), "ACTUALIZANDO EN CONTROL iMPORTACION ")
                                                           ' The control procedure name is
                                                           ' "SP_UpdateImportadoControlImportacion" followed by
                                                           ' the enum name. It is called with no arguments and
                                                           ' uses the global system connection string.
                                                           If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(String.Format("SP_UpdateImportadoControlImportacion{0}", Modulo.ToString())) Then
                                                               dtXML = LORVAVEX.PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(String.Format("SP_UpdateImportadoControlImportacion{0}", Modulo.ToString()), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 900)
                                                           End If
                                                       End Try
                                                   End If

                                                   ' These three lines run only when the task reaches
                                                   ' its end without an exception. For example, 10
                                                   ' fetched rows with 2 failures logs "Registros: 10"
                                                   ' and "No Procesados: 2", each on a new line.
                                                   IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), vbNewLine + "Registros: " + oResult.TotalRegisters.ToString())
                                                   ' On this path the method does not assign Message,
                                                   ' so the line shows the value it started with.
                                                   IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), vbNewLine + "Mensage: " + oResult.Message)
                                                   IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), vbNewLine + "No Procesados: " + oResult.Unprocessed.Count.ToString())

                                               Catch xError As Exception
                                                   ' Every batch-level exception ends here, including
                                                   ' save failures rethrown above. TotalRegisters and
                                                   ' Unprocessed keep whatever they held at that
                                                   ' moment.
                                                   oResult.ResultType = CLS_ImportResult_Info.eResultType.ERROR
                                                   oResult.Message = xError.Message
                                               End Try
                                               Return oResult
                                           End Function)
        ' Wait blocks the calling thread until the task ends. Because the lambda catches its own
        ' exceptions, Wait does not throw for batch failures.
        result.Wait()
        ' Forces a full garbage collection after each batch, once that batch's datasets are out of
        ' scope.
        GC.Collect()
        ' The task has finished by now, so reading Result does not block again.
        Return result.Result
    End Function

    ''' <summary>
    ''' Checks that the module's complement book and its master book exist. The first missing book
    ''' is logged, and the method returns False. Modules other than the three listed always pass.
    ''' </summary>
    Private Function ValidExistBook(rutaDirectorio As String, Modulo As eModuleName) As Boolean
        Dim existBook As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        ' Each module checks two books in a fixed order: its complement book first, then its
        ' master book. Only the first missing one is logged.
        Select Case Modulo
            Case eModuleName.AUDITANET
                ' For AUDITANET the names are ComplementoCartaPorteSAT and gmaestrasat, for
                ' GUARDATA ComplementoCartaPorteGDT and gmaestra, and for VALIDANET
                ' ComplementoCartaPorteVAL and eFact_ReceivedCFD.
                If existBook.ChkifBookExists("ComplementoCartaPorteSAT") = False Then
                    IO.File.AppendAllLines(rutaDirectorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"No se encontro el book de ComplementoCartaPorteSAT."})
                    Return False
                End If
                If existBook.ChkifBookExists("gmaestrasat") = False Then
                    IO.File.AppendAllLines(rutaDirectorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"No se encontro el book de gmaestrasat."})
                    Return False
                End If
            Case eModuleName.GUARDATA
                If existBook.ChkifBookExists("ComplementoCartaPorteGDT") = False Then
                    IO.File.AppendAllLines(rutaDirectorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"No se encontro el book de ComplementoCartaPorteGDT."})
                    Return False
                End If
                If existBook.ChkifBookExists("gmaestra") = False Then
                    IO.File.AppendAllLines(rutaDirectorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"No se encontro el book de gmaestra."})
                    Return False
                End If
            Case eModuleName.VALIDANET
                If existBook.ChkifBookExists("ComplementoCartaPorteVAL") = False Then
                    IO.File.AppendAllLines(rutaDirectorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"No se encontro el book de ComplementoCartaPorteVAL."})
                    Return False
                End If
                If existBook.ChkifBookExists("eFact_ReceivedCFD") = False Then
                    IO.File.AppendAllLines(rutaDirectorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), New String() {"No se encontro el book de eFact_ReceivedCFD."})
                    Return False
                End If
        End Select
        ' Reached when both books of the module exist, or when Modulo is none of the three, such
        ' as NINGUNO. For such a module each ProcesImport pass then ends with an ERROR result and
        ' an empty message.
        Return True
    End Function

    ''' <summary>
    ''' Counts the rows in the module's control table that are Carta Porte invoices not yet
    ''' imported. The table name comes only from the fixed literals below. Any other module leaves
    ''' it empty, and the query then fails.
    ''' </summary>
    Public Function getCantFaltxImport(Modulo As eModuleName) As Integer
        ' An empty name makes the query text read "from  where", which fails at the database.
        Dim tableName As String = ""
        Select Case Modulo
            Case eModuleName.AUDITANET
                tableName = "ControlImportacionSAT"
            Case eModuleName.GUARDATA
                tableName = "ControlImportacionGDT"
            Case eModuleName.VALIDANET
                tableName = "ControlImportacionVAL"
        End Select

        ' The table name is always one of the three literals above or empty, so the concatenation
        ' adds no caller text to the SQL. The query uses the global system connection string, not
        ' ConnectionString.
        Dim dtData As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("select count(num_doc) from " + tableName + " where EsCartaPorte=1 and CPImportado=0", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        If dtData.Rows.Count > 0 Then
            ' COUNT always returns one row. The value is converted implicitly to Integer on
            ' return.
            Return dtData.Rows(0)(0)
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Manual test that parses one chosen file into the same in-memory datasets as ProcesImport. No
    ''' Update is called, so nothing is written to the database. It shows an open-file dialog and a
    ''' message box, so it must run on a UI (STA) thread.
    ''' </summary>
    Public Function testProcesImport(Modulo As eModuleName) As CLS_ImportResult_Info
        Dim oResult As New CLS_ImportResult_Info
        oResult.ResultType = CLS_ImportResult_Info.eResultType.SUCCESS

        ' Any exception, including the one for an unsupported module, becomes an ERROR result
        ' instead of reaching the caller.
        Try

            Dim bllComplemento As CartaPorteCore.BusinessLayer.CLS_ComplementoCartaPorte_BAL = Nothing
            Dim bllCartaPorteUbicacion As CartaPorteCore.BusinessLayer.CLS_CartaPorteUbicacion_BAL = Nothing
            Dim bllCartaPorteTranspMaritimo As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteMaritimo_BAL = Nothing
            Dim bllCartaPorteTranspFerroviario As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviario_BAL = Nothing
            Dim bllCartaPorteTranspFerroviarioCarro As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteFerroviarioCarro_BAL = Nothing
            Dim bllCartaPorteTranspAereo As CartaPorteCore.BusinessLayer.CLS_CartaPorteTransporteAereo_BAL = Nothing
            Dim bllCartaPortePropietario As CartaPorteCore.BusinessLayer.CLS_CartaPortePropietario_BAL = Nothing
            Dim bllCartaPorteOperador As CartaPorteCore.BusinessLayer.CLS_CartaPorteOperador_BAL = Nothing
            Dim bllCartaPorteNotificado As CartaPorteCore.BusinessLayer.CLS_CartaPorteNotificado_BAL = Nothing
            Dim bllCartaPorteMercancia As CartaPorteCore.BusinessLayer.CLS_CartaPorteMercancia_BAL = Nothing
            Dim bllCartaPorteAutoTransporteFederal As CartaPorteCore.BusinessLayer.CLS_CartaPorteAutoTransporteFederal_BAL = Nothing
            Dim bllCartaPorteArrendatario As CartaPorteCore.BusinessLayer.CLS_CartaPorteArrendatario_BAL = Nothing
            Dim bllCartaPortePedimento As CartaPorteCore.BusinessLayer.CLS_CartaPortePedimento_BAL = Nothing
            Dim bllGuiasIdentificacion As CartaPorteCore.BusinessLayer.CLS_CartaPorteGuiaIdentificacion_BAL = Nothing

            ' Same module-to-BAL mapping as ProcesImport. Any other module throws an exception
            ' with an empty message.
            Select Case Modulo
                Case eModuleName.AUDITANET
                    bllComplemento = New CLS_ComplementoCartaPorteSAT_BAL()
                    bllCartaPorteUbicacion = New CLS_CartaporteUbicacionSAT_BAL()
                    bllCartaPorteTranspMaritimo = New CLS_CartaPorteTransporteMaritimoSAT_BAL()
                    bllCartaPorteTranspFerroviario = New CLS_CartaPorteTransporteFerroviarioSAT_BAL()
                    bllCartaPorteTranspFerroviarioCarro = New CLS_CartaPorteTransporteFerroviarioCarroSAT_BAL()
                    bllCartaPorteTranspAereo = New CLS_CartaPorteTransporteAereoSAT_BAL()
                    bllCartaPortePropietario = New CLS_CartaPortePropietarioSAT_BAL()
                    bllCartaPorteOperador = New CLS_CartaPorteOperadorSAT_BAL()
                    bllCartaPorteNotificado = New CLS_CartaPorteNotificadoSAT_BAL()
                    bllCartaPorteMercancia = New CLS_CartaPorteMercanciaSAT_BAL()
                    bllCartaPorteAutoTransporteFederal = New CLS_CartaPorteAutoTransporteFederalSAT_BAL()
                    bllCartaPorteArrendatario = New CLS_CartaPorteArrendatarioSAT_BAL()
                    bllCartaPortePedimento = New CLS_CartaPortePedimentoSAT_BAL()
                    bllGuiasIdentificacion = New CLS_CartaPorteGuiaIdentificacionSAT_BAL
                Case eModuleName.GUARDATA
                    bllComplemento = New CLS_ComplementoCartaPorteGDT_BAL()
                    bllCartaPorteUbicacion = New CLS_CartaporteUbicacionGDT_BAL()
                    bllCartaPorteTranspMaritimo = New CLS_CartaPorteTransporteMaritimoGDT_BAL()
                    bllCartaPorteTranspFerroviario = New CLS_CartaPorteTransporteFerroviarioGDT_BAL()
                    bllCartaPorteTranspFerroviarioCarro = New CLS_CartaPorteTransporteFerroviarioCarroGDT_BAL()
                    bllCartaPorteTranspAereo = New CLS_CartaPorteTransporteAereoGDT_BAL()
                    bllCartaPortePropietario = New CLS_CartaPortePropietarioGDT_BAL()
                    bllCartaPorteOperador = New CLS_CartaPorteOperadorGDT_BAL()
                    bllCartaPorteNotificado = New CLS_CartaPorteNotificadoGDT_BAL()
                    bllCartaPorteMercancia = New CLS_CartaPorteMercanciaGDT_BAL()
                    bllCartaPorteAutoTransporteFederal = New CLS_CartaPorteAutoTransporteFederalGDT_BAL()
                    bllCartaPorteArrendatario = New CLS_CartaPorteArrendatarioGDT_BAL()
                    bllCartaPortePedimento = New CLS_CartaPortePedimentoGDT_BAL()
                    bllGuiasIdentificacion = New CLS_CartaPorteGuiaIdentificacionGDT_BAL
                Case eModuleName.VALIDANET
                    bllComplemento = New CLS_ComplementoCartaPorteVAL_BAL()
                    bllCartaPorteUbicacion = New CLS_CartaporteUbicacionVAL_BAL()
                    bllCartaPorteTranspMaritimo = New CLS_CartaPorteTransporteMaritimoVAL_BAL()
                    bllCartaPorteTranspFerroviario = New CLS_CartaPorteTransporteFerroviarioVAL_BAL()
                    bllCartaPorteTranspFerroviarioCarro = New CLS_CartaPorteTransporteFerroviarioCarroVAL_BAL()
                    bllCartaPorteTranspAereo = New CLS_CartaPorteTransporteAereoVAL_BAL()
                    bllCartaPortePropietario = New CLS_CartaPortePropietarioVAL_BAL()
                    bllCartaPorteOperador = New CLS_CartaPorteOperadorVAL_BAL()
                    bllCartaPorteNotificado = New CLS_CartaPorteNotificadoVAL_BAL()
                    bllCartaPorteMercancia = New CLS_CartaPorteMercanciaVAL_BAL()
                    bllCartaPorteAutoTransporteFederal = New CLS_CartaPorteAutoTransporteFederalVAL_BAL()
                    bllCartaPorteArrendatario = New CLS_CartaPorteArrendatarioVAL_BAL()
                    bllCartaPortePedimento = New CLS_CartaPortePedimentoVAL_BAL()
                    bllGuiasIdentificacion = New CLS_CartaPorteGuiaIdentificacionVAL_BAL
                Case Else
                    Throw New Exception("")
            End Select
            ' No database fetch happens here. The XML comes from a file the user picks.
            Dim bllCartaPorte As New CFDLib.Bussines.Complementos.CLS_CartaPorte
            Dim objCartaPorte As New CFDLib.Entities.Complementos.CLS_CartaPorte_Info
            Dim CartaPorteInfo As New CFDLib.Entities.Complementos.CartaPorte.CartaPorte
            Dim objBook As New CLS_Book
            Dim MercanciasBookId As Integer = objBook.GetId(bllCartaPorteMercancia.BookName)
            Dim TransportMaritimoBookId As Integer = objBook.GetId(bllCartaPorteTranspMaritimo.BookName)
            Dim TransportFerroviarioBookId As Integer = objBook.GetId(bllCartaPorteTranspFerroviario.BookName)
            Dim TranspFerroviarioCarroBookId As Integer = objBook.GetId(bllCartaPorteTranspFerroviarioCarro.BookName)
            Dim TranspFederalBookId As Integer = objBook.GetId(bllCartaPorteAutoTransporteFederal.BookName)
            Dim PropietarioBookId As Integer = objBook.GetId(bllCartaPortePropietario.BookName)
            Dim OperadorBookId As Integer = objBook.GetId(bllCartaPorteOperador.BookName)
            Dim NotificadoBookId As Integer = objBook.GetId(bllCartaPorteNotificado.BookName)
            Dim ArrendatarioBookId As Integer = objBook.GetId(bllCartaPorteArrendatario.BookName)
            Dim PedimentoBookId As Integer = objBook.GetId(bllCartaPortePedimento.BookName)
            Dim GuiasIdentificacionBookId As Integer = objBook.GetId(bllGuiasIdentificacion.BookName)

            ' The datasets are built as in ProcesImport, so the parsers see the same columns, but
            ' this method never saves them.
            Dim bdsComplementoCartaPorte = New CLS_BookDataset(bllComplemento.BookName(), "num_doc=0") With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteUbicaciones = New CLS_BookDataset(bllCartaPorteUbicacion.BookName(), "num_doc=0") With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteMercancia = New CLS_BookDataset(MercanciasBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteTransMaritimo = New CLS_BookDataset(TransportMaritimoBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteTransFerroviario = New CLS_BookDataset(TransportFerroviarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteTransFerroviarioCarro = New CLS_BookDataset(TranspFerroviarioCarroBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteTransAereo = New CLS_BookDataset(bllCartaPorteTranspAereo.BookName(), "num_doc=0") With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteAutoTransporteFederal = New CLS_BookDataset(TranspFederalBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsCartaPortePropietario = New CLS_BookDataset(PropietarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteOperador = New CLS_BookDataset(OperadorBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteNotificado = New CLS_BookDataset(bllCartaPorteNotificado.BookName(), "num_doc=0") With {.ConnectionString = ConnectionString}
            Dim bdsCartaPorteArrendatario = New CLS_BookDataset(ArrendatarioBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsCartaPortePedimento = New CLS_BookDataset(PedimentoBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}
            Dim bdsGuiasIdentificacion = New CLS_BookDataset(GuiasIdentificacionBookId, "num_doc=0", "", True) With {.ConnectionString = ConnectionString}

            ' The same in-memory link columns are added, so the parsers and Descartar find the
            ' columns they write and filter on.
            bdsCartaPorteTransFerroviarioCarro.HeaderTable.Columns.Add("ParentCpGuid")
            bdsGuiasIdentificacion.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPortePedimento.HeaderTable.Columns.Add("ParentCpGuid")

            bdsComplementoCartaPorte.HeaderTable.Columns.Add("CpGuid")
            bdsCartaPorteUbicaciones.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPorteMercancia.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPorteTransMaritimo.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPorteTransFerroviario.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPorteTransAereo.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPorteAutoTransporteFederal.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPortePropietario.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPorteOperador.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPorteNotificado.HeaderTable.Columns.Add("ParentCpGuid")
            bdsCartaPorteArrendatario.HeaderTable.Columns.Add("ParentCpGuid")


            Dim listFiles As New List(Of String)
            ' Only FileName is read from the dialog, so one file is handled per run.
            Dim ofd = New OpenFileDialog
            ' If the dialog is cancelled, the list stays empty, no parsing happens, and only the
            ' three log lines below are written.
            If ofd.ShowDialog = DialogResult.OK Then
                listFiles.Add(ofd.FileName)
            End If


            ' The loop runs at most once, because the list holds at most one file.
            For Each fileName In listFiles
                ' This guid is used only if the failure happens before the key is replaced with
                ' "1" below.
                Dim ComprobanteGuid = System.Guid.NewGuid().ToString()
                Try

                    ' ReadAllText reads the whole file. A missing or locked file throws into the
                    ' catch, and the file name is recorded as unprocessed.
                    Dim content As String = My.Computer.FileSystem.ReadAllText(fileName)
                    ' The full XML is shown in a message box before parsing, and parsing waits
                    ' until the user closes it.
                    MsgBox(content)
                    objCartaPorte = bllCartaPorte.GetCartaPorte(content)
                    If objCartaPorte Is Nothing Then Throw New Exception("No se encontró el complemento Carta Porte")
                    If Not String.IsNullOrWhiteSpace(objCartaPorte.Version) Then
                        ' The test rows use the fixed ComprobanteId 150 instead of a value read
                        ' from the database.
                        Dim ComprobanteId As Integer = 150

                        ' The generated guid is replaced with "1", so every test row, and the
                        ' Descartar calls in the catch, use "1" as the invoice key.
                        ComprobanteGuid = "1"
                        ' There is no Case Else here. An unknown version writes no rows and raises
                        ' no error, unlike in ProcesImport.
                        Select Case objCartaPorte.Version
                            Case "1.0"
                                ParseToDataTableComplementoCartaPorte(bdsComplementoCartaPorte, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableCartaPorteUbicaciones(bdsCartaPorteUbicaciones, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableTransporteMaritimo(bdsCartaPorteTransMaritimo, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableTransporteFerroViario(bdsCartaPorteTransFerroviario, bdsCartaPorteTransFerroviarioCarro, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableTransporteAereo(bdsCartaPorteTransAereo, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableTransporteFederal(bdsCartaPorteAutoTransporteFederal, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableMercancias(bdsCartaPorteMercancia, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTablePropietario(bdsCartaPortePropietario, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableOperador(bdsCartaPorteOperador, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableNotificado(bdsCartaPorteNotificado, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableArrendatario(bdsCartaPorteArrendatario, objCartaPorte.CartaPorte10, ComprobanteId, ComprobanteGuid)
                            Case "2.0"
                                ParseToDataTableComplementoCartaPorte20(bdsComplementoCartaPorte, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableCartaPorteUbicaciones20(bdsCartaPorteUbicaciones, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableTransporteMaritimo20(bdsCartaPorteTransMaritimo, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableTransporteFerroViario20(bdsCartaPorteTransFerroviario, bdsCartaPorteTransFerroviarioCarro, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableTransporteAereo20(bdsCartaPorteTransAereo, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableAutoTransporte20(bdsCartaPorteAutoTransporteFederal, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableMercancias20(bdsCartaPorteMercancia, bdsCartaPortePedimento, bdsGuiasIdentificacion, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTablePropietario20(bdsCartaPortePropietario, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableOperador20(bdsCartaPorteOperador, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableNotificado20(bdsCartaPorteNotificado, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                                ParseToDataTableArrendatario20(bdsCartaPorteArrendatario, objCartaPorte.CartaPorte20, ComprobanteId, ComprobanteGuid)
                        End Select

                    End If

                    ' The callback fires for the test file just as it does for an invoice in a
                    ' real batch.
                    If callback IsNot Nothing Then
                        callback.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS"})
                    End If
                Catch xError As Exception
                    ' The file path, not a UUID, identifies the failed entry in Unprocessed.
                    oResult.Unprocessed.Add(fileName)
                    Descartar(bdsComplementoCartaPorte, ComprobanteGuid, "CpGuid")
                    Descartar(bdsCartaPorteUbicaciones, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteTransMaritimo, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteTransFerroviario, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteTransFerroviarioCarro, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteTransAereo, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteAutoTransporteFederal, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteMercancia, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPortePropietario, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteOperador, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteNotificado, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPorteArrendatario, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsCartaPortePedimento, ComprobanteGuid, "ParentCpGuid")
                    Descartar(bdsGuiasIdentificacion, ComprobanteGuid, "ParentCpGuid")
                End Try

            Next
            ' TotalRegisters is never set in this method, so this log line shows whatever value
            ' the result object starts with.
            IO.Directory.CreateDirectory(Directorio)
            ' The directory is created just above because this method does not go through
            ' ImportXML. The three lines append to the same module log that a real batch uses.
            IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), vbNewLine + "Registros: " + oResult.TotalRegisters.ToString())
            IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), vbNewLine + "Mensage: " + oResult.Message)
            IO.File.AppendAllText(Directorio + String.Format("\Bitacora{0}.txt", Modulo.ToString()), vbNewLine + "No Procesados: " + oResult.Unprocessed.Count.ToString())

        Catch xError As Exception
            oResult.ResultType = CLS_ImportResult_Info.eResultType.ERROR
            oResult.Message = xError.Message
        End Try
        ' ResultType stays SUCCESS unless an exception escapes the file loop. A failure inside the
        ' loop shows only in Unprocessed.
        Return oResult
    End Function

End Class
End Namespace
