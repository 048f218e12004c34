Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading.Thread
Imports CFDLib.Entities.Complementos.CartaPorte20
Imports CFDLib.Entities.Complementos.CartaPorte30
Imports CFDLib.Entities.Complementos.CartaPorte31
Imports CFDLib.Entities.XmlDeserializer
Imports ImportacionCartaPorteCore.Common
Imports ImportacionCartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Models


Partial Public Class CLS_ImportacionCartaPorte_BAL


#Region "Parsear"
    ''' <summary>
    ''' Copies every figure with TipoFigura "01" of a 2.0 complement into the operator header table;
    ''' the row gets its own row_guid, but nothing here writes detail rows for it.
    ''' </summary>
    Private Sub ParseToDataTableOperador20(ByRef bdsOperador As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        ' Every column write and each Rows.Add below sits inside this Try. An exception from any
        ' one figure ends the loop at that figure, and the remaining figures of the complement are
        ' never read.
        Try
            ' A complement whose FiguraTransporte is Nothing adds no operator rows and raises
            ' nothing. CartaporteInfo itself is not checked, so passing Nothing for it throws
            ' here, and the Catch below rewraps that exception.
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                ' Figures are visited in list order, so operator rows land in HeaderTable in the
                ' same order they appear in the complement.
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte

                    ' The match is an exact string comparison, so a code with padding or a
                    ' different format is skipped without error.
                    If FiguraItem.TipoFigura = "01" Then
                        ' The row stays detached until Rows.Add, so table constraints on it are
                        ' checked only at that call, not while its columns are being filled.
                        Dim drOperador As DataRow = bdsOperador.HeaderTable.NewRow()
                        ' Guid.NewGuid yields a new value on every call. Importing the same
                        ' complement twice therefore gives its operators different row_guid
                        ' values, and row_guid alone cannot reveal a repeated import.
                        Dim objid As Guid = Guid.NewGuid()
                        ' BeginEdit holds back row change events and checks until EndEdit, so the
                        ' column writes that follow count as a single edit of the still detached
                        ' row.
                        drOperador.BeginEdit()
                        ' Every row of this complement carries the same id in ParentCpGuid, which
                        ' is what ties operators, notified parties and lessors back to one
                        ' transport document.
                        drOperador("ParentCpGuid") = id
                        ' Guid.ToString with no format argument gives the 36-character hyphenated
                        ' form, so the row_guid column must accept text of at least that length or
                        ' this assignment fails.
                        drOperador("row_guid") = objid.ToString()
                        ' ComprobanteId is written unchanged on every row, so all figures of one
                        ' invoice share it regardless of their role.
                        drOperador("ComprobanteId") = ComprobanteId
                        ' RFCFigura and the values after it are copied exactly as received, with
                        ' no trimming or validation here. Only the column types and constraints of
                        ' HeaderTable decide whether a value is rejected.
                        drOperador("RFC") = FiguraItem.RFCFigura
                        drOperador("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drOperador("Nombre") = FiguraItem.NombreFigura
                        drOperador("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        ' NumLicencia is written only by the three operator methods. The notified
                        ' and lessor methods further down never set this column on their rows.
                        drOperador("NumLicencia") = FiguraItem.NumLicencia
                        ' Extranjero is true only when NumRegIdTribFigura has a non-blank
                        ' character; an empty or whitespace-only value counts as domestic.
                        drOperador("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        ' With no Domicilio, the address columns are never written and keep
                        ' whatever default the table defines.
                        If Not FiguraItem.Domicilio Is Nothing Then
                            ' Each Domicilio member goes one for one to the column of the same
                            ' name, with no formatting, lookup or joining of values.
                            drOperador("Pais") = FiguraItem.Domicilio.Pais
                            drOperador("Calle") = FiguraItem.Domicilio.Calle
                            drOperador("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drOperador("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drOperador("Colonia") = FiguraItem.Domicilio.Colonia
                            drOperador("Localidad") = FiguraItem.Domicilio.Localidad
                            drOperador("Referencia") = FiguraItem.Domicilio.Referencia
                            drOperador("Municipio") = FiguraItem.Domicilio.Municipio
                            drOperador("Estado") = FiguraItem.Domicilio.Estado
                            drOperador("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        drOperador.EndEdit()
                        ' Figures added before a later one fails stay in HeaderTable; the method
                        ' does not roll back what it has already added.
                        bdsOperador.HeaderTable.Rows.Add(drOperador)
                    End If

                Next
            End If
        Catch ex As Exception
            ' Callers get a plain Exception carrying only the message; the original exception type
            ' and stack trace do not travel with it, and this version adds no method name to the
            ' text.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same mapping as ParseToDataTableOperador20 for the 3.0 complement; keep the column list
    ''' identical across versions, since the same table receives all of them.
    ''' </summary>
    Private Sub ParseToDataTableOperador30(ByRef bdsOperador As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        Try
            ' When FiguraTransporte is Nothing the loop is skipped entirely, and the method
            ' returns with HeaderTable exactly as it was.
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                ' Only the element type differs from the 2.0 loop. The 3.0 figure class exposes
                ' the same member names read below, so the two bodies can be compared line by line
                ' when one of them changes.
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte

                    ' VB string equality treats Nothing as an empty string. A figure whose
                    ' TipoFigura is Nothing therefore compares unequal to "01" and is skipped
                    ' rather than throwing.
                    If FiguraItem.TipoFigura = "01" Then
                        Dim drOperador As DataRow = bdsOperador.HeaderTable.NewRow()
                        ' Declared inside the If, so each matched figure gets its own value.
                        ' Moving this declaration above the loop would give every operator of the
                        ' complement the same row_guid.
                        Dim objid As Guid = Guid.NewGuid()
                        drOperador.BeginEdit()
                        ' id is written exactly as the caller passed it. The method neither checks
                        ' nor creates it, so the caller alone decides which figures share a
                        ' transport document.
                        drOperador("ParentCpGuid") = id
                        drOperador("row_guid") = objid.ToString()
                        drOperador("ComprobanteId") = ComprobanteId
                        drOperador("RFC") = FiguraItem.RFCFigura
                        drOperador("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drOperador("Nombre") = FiguraItem.NombreFigura
                        drOperador("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        drOperador("NumLicencia") = FiguraItem.NumLicencia
                        ' If(x, False, True) is just the negation of the whitespace test. A
                        ' NumRegIdTribFigura of "ABC123" gives True, while Nothing or "   " gives
                        ' False.
                        drOperador("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        ' Only Domicilio being Nothing is tested. When a Domicilio is present,
                        ' each of its members is copied as it stands, with no per-field check.
                        If Not FiguraItem.Domicilio Is Nothing Then
                            drOperador("Pais") = FiguraItem.Domicilio.Pais
                            drOperador("Calle") = FiguraItem.Domicilio.Calle
                            drOperador("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drOperador("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drOperador("Colonia") = FiguraItem.Domicilio.Colonia
                            drOperador("Localidad") = FiguraItem.Domicilio.Localidad
                            drOperador("Referencia") = FiguraItem.Domicilio.Referencia
                            drOperador("Municipio") = FiguraItem.Domicilio.Municipio
                            drOperador("Estado") = FiguraItem.Domicilio.Estado
                            drOperador("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        drOperador.EndEdit()
                        ' Rows.Add is where the table applies its own rules. A row that breaks a
                        ' constraint defined on HeaderTable throws here, and the Catch reports it
                        ' with this method's name in front.
                        bdsOperador.HeaderTable.Rows.Add(drOperador)
                    End If

                Next
            End If
        Catch ex As Exception
            ' The method name is prefixed so callers can tell which version and role failed; the
            ' original exception type is not kept.
            Throw New Exception("ParseToDataTableOperador30: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same mapping as ParseToDataTableOperador20 for the 3.1 complement.
    ''' </summary>
    Private Sub ParseToDataTableOperador31(ByRef bdsOperador As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        Try
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                ' The figure type comes from the CartaPorte31 namespace. The rest of the loop body
                ' reads the same members as the 2.0 and 3.0 versions.
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte

                    ' Operators, notified parties and lessors are told apart only by this code,
                    ' "01" here and "04" and "03" in the methods below, and all of them are read
                    ' from the same FiguraTransporte list.
                    If FiguraItem.TipoFigura = "01" Then
                        Dim drOperador As DataRow = bdsOperador.HeaderTable.NewRow()
                        ' A new Guid is created per matched figure, the same as in the 2.0 and 3.0
                        ' operator methods, so row_guid values never repeat within one call.
                        Dim objid As Guid = Guid.NewGuid()
                        drOperador.BeginEdit()
                        drOperador("ParentCpGuid") = id
                        drOperador("row_guid") = objid.ToString()
                        drOperador("ComprobanteId") = ComprobanteId
                        drOperador("RFC") = FiguraItem.RFCFigura
                        drOperador("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drOperador("Nombre") = FiguraItem.NombreFigura
                        drOperador("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        drOperador("NumLicencia") = FiguraItem.NumLicencia
                        ' A figure is marked foreign from its tax registration number alone.
                        ' ResidenciaFiscalFigura plays no part in this flag.
                        drOperador("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        If Not FiguraItem.Domicilio Is Nothing Then
                            drOperador("Pais") = FiguraItem.Domicilio.Pais
                            drOperador("Calle") = FiguraItem.Domicilio.Calle
                            drOperador("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drOperador("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drOperador("Colonia") = FiguraItem.Domicilio.Colonia
                            drOperador("Localidad") = FiguraItem.Domicilio.Localidad
                            drOperador("Referencia") = FiguraItem.Domicilio.Referencia
                            drOperador("Municipio") = FiguraItem.Domicilio.Municipio
                            drOperador("Estado") = FiguraItem.Domicilio.Estado
                            drOperador("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        drOperador.EndEdit()
                        ' Each operator row is attached as soon as it is complete, because
                        ' operators have no detail rows that must go in first.
                        bdsOperador.HeaderTable.Rows.Add(drOperador)
                    End If

                Next
            End If
        Catch ex As Exception
            ' The text reaching callers reads "ParseToDataTableOperador31: " followed by the inner
            ' message. A column error therefore shows that prefix plus the DataRow error text.
            Throw New Exception("ParseToDataTableOperador31: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' For the original complement, notified parties sit in their own list under FiguraTransporte,
    ''' so every entry is copied and no TipoFigura filter applies.
    ''' </summary>
    Private Sub ParseToDataTableNotificado(ByRef bdsNotificado As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            ' Only the Notificado list is checked for Nothing; FiguraTransporte itself must be
            ' present, or the access throws and comes back out as a plain Exception.
            If Not CartaporteInfo.FiguraTransporte.Notificado Is Nothing Then
                ' In this version an entry's role comes from the list it sits in, not from a
                ' TipoFigura code. The entries also use their own member names, such as
                ' RFCNotificado.
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteNotificado In CartaporteInfo.FiguraTransporte.Notificado

                    ' En caso de que el operador venga vacio puede ser la Version10 por lo que traslado a almacenar el operador en esta tabla de notificados
                    Dim drNotificado As DataRow = bdsNotificado.HeaderTable.NewRow()
                    drNotificado.BeginEdit()
                    drNotificado("ParentCpGuid") = id
                    ' ComprobanteId and id are the only values taken from the parameters. Every
                    ' other column is filled from the entry itself.
                    drNotificado("ComprobanteId") = ComprobanteId
                    drNotificado("RFC") = FiguraItem.RFCNotificado
                    drNotificado("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalNotificado
                    drNotificado("Nombre") = FiguraItem.NombreNotificado
                    drNotificado("NumRegIdTrib") = FiguraItem.NumRegIdTribNotificado
                    ' A non-blank NumRegIdTribNotificado such as "XYZ99" marks the party as
                    ' foreign, whatever ResidenciaFiscalNotificado holds.
                    drNotificado("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribNotificado), False, True)
                    ' Only the original-version methods fill DomicilioEspecificado; the 2.0, 3.0
                    ' and 3.1 methods leave it at the table default even when an address is
                    ' present.
                    drNotificado("DomicilioEspecificado") = If(FiguraItem.Domicilio Is Nothing, False, True)
                    ' This uses the same Nothing test as DomicilioEspecificado above, so that flag
                    ' is True exactly when the address columns below are written.
                    If Not FiguraItem.Domicilio Is Nothing Then
                        drNotificado("Pais") = FiguraItem.Domicilio.Pais
                        drNotificado("Calle") = FiguraItem.Domicilio.Calle
                        drNotificado("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                        drNotificado("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                        drNotificado("Colonia") = FiguraItem.Domicilio.Colonia
                        drNotificado("Localidad") = FiguraItem.Domicilio.Localidad
                        drNotificado("Referencia") = FiguraItem.Domicilio.Referencia
                        drNotificado("Municipio") = FiguraItem.Domicilio.Municipio
                        drNotificado("Estado") = FiguraItem.Domicilio.Estado
                        drNotificado("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                    End If
                    drNotificado.EndEdit()
                    ' Each entry is added as soon as it is built. If the third entry fails, the
                    ' first two are already in HeaderTable when the exception leaves the method.
                    bdsNotificado.HeaderTable.Rows.Add(drNotificado)

                Next
            End If
        Catch ex As Exception
            ' Rethrown as a plain Exception with the message only, so callers cannot catch by the
            ' original exception type.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies every figure with TipoFigura "04" of a 2.0 complement into the notified table; no
    ''' row_guid is set here.
    ''' </summary>
    Private Sub ParseToDataTableNotificado20(ByRef bdsNotificado As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        Try
            ' In 2.0, FiguraTransporte is itself the flat list of figures. The Nothing check
            ' therefore sits on it directly, rather than on a role-specific sub-list as in the
            ' original version.
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte
                    ' Any other TipoFigura in the same list is left to the operator and lessor
                    ' methods, so one figure list is read once per role.
                    If FiguraItem.TipoFigura = "04" Then
                        ' The row is built from the same figure members as an operator row, only
                        ' without NumLicencia. A figure's code thus decides both which table it
                        ' reaches and which columns it fills.
                        Dim drNotificado As DataRow = bdsNotificado.HeaderTable.NewRow()
                        drNotificado.BeginEdit()
                        drNotificado("ParentCpGuid") = id
                        drNotificado("ComprobanteId") = ComprobanteId
                        drNotificado("RFC") = FiguraItem.RFCFigura
                        drNotificado("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drNotificado("Nombre") = FiguraItem.NombreFigura
                        drNotificado("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        ' Extranjero follows the same rule as for operators, so one figure gets
                        ' the same value whichever role it is filed under.
                        drNotificado("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        If Not FiguraItem.Domicilio Is Nothing Then
                            drNotificado("Pais") = FiguraItem.Domicilio.Pais
                            drNotificado("Calle") = FiguraItem.Domicilio.Calle
                            drNotificado("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drNotificado("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drNotificado("Colonia") = FiguraItem.Domicilio.Colonia
                            drNotificado("Localidad") = FiguraItem.Domicilio.Localidad
                            drNotificado("Referencia") = FiguraItem.Domicilio.Referencia
                            drNotificado("Municipio") = FiguraItem.Domicilio.Municipio
                            drNotificado("Estado") = FiguraItem.Domicilio.Estado
                            drNotificado("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        drNotificado.EndEdit()
                        ' The row is added right after EndEdit. Notified parties have no detail
                        ' step, unlike the lessor methods, which add their header only after its
                        ' details.
                        bdsNotificado.HeaderTable.Rows.Add(drNotificado)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Unlike the 3.0 and 3.1 versions, the message is passed on without a method name, so
            ' its text gives no hint of which method failed.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same mapping as ParseToDataTableNotificado20 for the 3.0 complement.
    ''' </summary>
    Private Sub ParseToDataTableNotificado30(ByRef bdsNotificado As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        Try
            ' A Nothing FiguraTransporte leaves the notified table untouched and raises no error.
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                ' The element type comes from CartaPorte30, while the members read are the same as
                ' in the 2.0 loop.
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte
                    ' The match is exact on "04". A figure coded "4" without the leading zero is
                    ' taken by neither this method nor any other method in this file.
                    If FiguraItem.TipoFigura = "04" Then
                        Dim drNotificado As DataRow = bdsNotificado.HeaderTable.NewRow()
                        drNotificado.BeginEdit()
                        drNotificado("ParentCpGuid") = id
                        drNotificado("ComprobanteId") = ComprobanteId
                        drNotificado("RFC") = FiguraItem.RFCFigura
                        drNotificado("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drNotificado("Nombre") = FiguraItem.NombreFigura
                        drNotificado("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        ' An empty or whitespace-only registration number leaves Extranjero False
                        ' even when the rest of the figure describes a foreign party.
                        drNotificado("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        If Not FiguraItem.Domicilio Is Nothing Then
                            drNotificado("Pais") = FiguraItem.Domicilio.Pais
                            drNotificado("Calle") = FiguraItem.Domicilio.Calle
                            drNotificado("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drNotificado("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drNotificado("Colonia") = FiguraItem.Domicilio.Colonia
                            drNotificado("Localidad") = FiguraItem.Domicilio.Localidad
                            drNotificado("Referencia") = FiguraItem.Domicilio.Referencia
                            drNotificado("Municipio") = FiguraItem.Domicilio.Municipio
                            drNotificado("Estado") = FiguraItem.Domicilio.Estado
                            drNotificado("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        drNotificado.EndEdit()
                        ' A constraint failure at this call ends the loop, and the Catch below
                        ' reports it with the 3.0 method name in front.
                        bdsNotificado.HeaderTable.Rows.Add(drNotificado)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Callers see "ParseToDataTableNotificado30: " before the inner text, the same pattern
            ' as the other 3.0 and 3.1 methods.
            Throw New Exception("ParseToDataTableNotificado30: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same mapping as ParseToDataTableNotificado20 for the 3.1 complement.
    ''' </summary>
    Private Sub ParseToDataTableNotificado31(ByRef bdsNotificado As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        Try
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                ' One FiguraTransporte list is walked separately by the operator, notified and
                ' lessor methods, so each 3.1 complement's list is read three times in all.
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte
                    ' Any code other than "01", "03" and "04" is read by none of the methods in
                    ' this file, so figures with such codes are dropped silently.
                    If FiguraItem.TipoFigura = "04" Then
                        Dim drNotificado As DataRow = bdsNotificado.HeaderTable.NewRow()
                        drNotificado.BeginEdit()
                        drNotificado("ParentCpGuid") = id
                        drNotificado("ComprobanteId") = ComprobanteId
                        drNotificado("RFC") = FiguraItem.RFCFigura
                        drNotificado("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drNotificado("Nombre") = FiguraItem.NombreFigura
                        drNotificado("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        ' As in the other versions, only the registration number decides
                        ' Extranjero, and the residence field is copied unchanged beside it.
                        drNotificado("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        If Not FiguraItem.Domicilio Is Nothing Then
                            drNotificado("Pais") = FiguraItem.Domicilio.Pais
                            drNotificado("Calle") = FiguraItem.Domicilio.Calle
                            drNotificado("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drNotificado("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drNotificado("Colonia") = FiguraItem.Domicilio.Colonia
                            drNotificado("Localidad") = FiguraItem.Domicilio.Localidad
                            drNotificado("Referencia") = FiguraItem.Domicilio.Referencia
                            drNotificado("Municipio") = FiguraItem.Domicilio.Municipio
                            drNotificado("Estado") = FiguraItem.Domicilio.Estado
                            drNotificado("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        drNotificado.EndEdit()
                        ' No row_guid or Guid is involved for notified rows, so the only links
                        ' back from a row are ParentCpGuid and ComprobanteId.
                        bdsNotificado.HeaderTable.Rows.Add(drNotificado)
                    End If
                Next
            End If
        Catch ex As Exception
            ' The prefixed message names the 3.1 notified method. Its inner text is whatever the
            ' failing DataRow or table call raised.
            Throw New Exception("ParseToDataTableNotificado31: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies every lessor of the original complement; unlike the later versions it sets no
    ''' row_guid and writes no detail rows.
    ''' </summary>
    Private Sub ParseToDataTableArrendatario(ByRef bdsArrendatario As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ByVal ComprobanteId As Decimal, ByVal id As String)
        Try
            ' As in the original notified method, only the Arrendatario sub-list is tested. A
            ' Nothing FiguraTransporte throws on this line and surfaces as a plain Exception.
            If Not CartaporteInfo.FiguraTransporte.Arrendatario Is Nothing Then
                ' Every lessor entry is copied with no code filter, since membership in the
                ' Arrendatario list already fixes the role.
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteArrendatario In CartaporteInfo.FiguraTransporte.Arrendatario
                    Dim drArrendatario As DataRow = bdsArrendatario.HeaderTable.NewRow()
                    drArrendatario.BeginEdit()
                    drArrendatario("ParentCpGuid") = id
                    drArrendatario("ComprobanteId") = ComprobanteId
                    ' The member names carry the Arrendatario suffix, but they map onto the same
                    ' column names used for the other roles, so the header columns match across
                    ' roles and versions.
                    drArrendatario("RFC") = FiguraItem.RFCArrendatario
                    drArrendatario("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalArrendatario
                    drArrendatario("Nombre") = FiguraItem.NombreArrendatario
                    drArrendatario("NumRegIdTrib") = FiguraItem.NumRegIdTribArrendatario
                    ' A lessor entry with a non-blank NumRegIdTribArrendatario such as "R-77"
                    ' gives True, while Nothing or blanks give False.
                    drArrendatario("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribArrendatario), False, True)
                    ' True only when the lessor has a Domicilio element at all, whatever its
                    ' fields hold.
                    drArrendatario("DomicilioEspecificado") = If(FiguraItem.Domicilio Is Nothing, False, True)
                    If Not FiguraItem.Domicilio Is Nothing Then
                        drArrendatario("Pais") = FiguraItem.Domicilio.Pais
                        drArrendatario("Calle") = FiguraItem.Domicilio.Calle
                        drArrendatario("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                        drArrendatario("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                        drArrendatario("Colonia") = FiguraItem.Domicilio.Colonia
                        drArrendatario("Localidad") = FiguraItem.Domicilio.Localidad
                        drArrendatario("Referencia") = FiguraItem.Domicilio.Referencia
                        drArrendatario("Municipio") = FiguraItem.Domicilio.Municipio
                        drArrendatario("Estado") = FiguraItem.Domicilio.Estado
                        drArrendatario("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                    End If
                    drArrendatario.EndEdit()
                    ' The row is added right after EndEdit. This version has no PartesTransporte
                    ' step, so header order in the table follows list order.
                    bdsArrendatario.HeaderTable.Rows.Add(drArrendatario)


                Next
            End If
        Catch ex As Exception
            ' The message is rethrown bare, matching the other original-version and 2.0 methods.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies every figure with TipoFigura "03" into the lessor header table and its
    ''' PartesTransporte into the detail table, all tagged with id and ComprobanteId.
    ''' </summary>
    Private Sub ParseToDataTableArrendatario20(ByRef bdsArrendatario As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        Try
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte
                    ' Take a FiguraTransporte list with figures coded "01", "03" and "04": it
                    ' yields one operator row, one lessor row from this method and one notified
                    ' row, each written by a different method.
                    If FiguraItem.TipoFigura = "03" Then
                        Dim drArrendatario As DataRow = bdsArrendatario.HeaderTable.NewRow()
                        ' A fresh GUID per lessor figure is what groups its PartesTransporte rows;
                        ' two figures in the same complement never share a parent_row_guid.
                        Dim objid As Guid = Guid.NewGuid()
                        drArrendatario.BeginEdit()
                        drArrendatario("ParentCpGuid") = id
                        drArrendatario("row_guid") = objid.ToString()
                        drArrendatario("ComprobanteId") = ComprobanteId
                        drArrendatario("RFC") = FiguraItem.RFCFigura
                        drArrendatario("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drArrendatario("Nombre") = FiguraItem.NombreFigura
                        drArrendatario("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        drArrendatario("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        If Not FiguraItem.Domicilio Is Nothing Then
                            drArrendatario("Pais") = FiguraItem.Domicilio.Pais
                            drArrendatario("Calle") = FiguraItem.Domicilio.Calle
                            drArrendatario("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drArrendatario("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drArrendatario("Colonia") = FiguraItem.Domicilio.Colonia
                            drArrendatario("Localidad") = FiguraItem.Domicilio.Localidad
                            drArrendatario("Referencia") = FiguraItem.Domicilio.Referencia
                            drArrendatario("Municipio") = FiguraItem.Domicilio.Municipio
                            drArrendatario("Estado") = FiguraItem.Domicilio.Estado
                            drArrendatario("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        ' EndEdit is called before the detail loop, yet the header stays detached
                        ' until after it, so the details are added while their parent is not yet
                        ' in HeaderTable.
                        drArrendatario.EndEdit()

                        ' A figure with no PartesTransporte still gets its header row, just with
                        ' no detail rows under it.
                        If Not FiguraItem.PartesTransporte Is Nothing Then

                            ' Each PartesTransporte entry gives one detail row. A lessor with
                            ' three parts yields three DetailsTable rows that share one
                            ' parent_row_guid.
                            For Each detailsItem As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte In FiguraItem.PartesTransporte
                                Dim detailsRow As DataRow = bdsArrendatario.DetailsTable.NewRow()
                                detailsRow.BeginEdit()
                                ' Detail rows point to their header through the same string that
                                ' went into row_guid, so both must come from one ToString call on
                                ' objid; a 36-character hyphenated form such as
                                ' "3f2504e0-4f89-11d3-9a0c-0305e82c3301" must match exactly.
                                detailsRow("parent_row_guid") = objid.ToString()
                                ' Only the ParteTransporte value is stored per part. The detail
                                ' row carries no ComprobanteId or ParentCpGuid, so it reaches its
                                ' document only through the header's row_guid.
                                detailsRow("ParteTransporteDet") = detailsItem.ParteTransporte
                                detailsRow.EndEdit()
                                ' Detail rows are attached one by one, so DetailsTable keeps the
                                ' order of PartesTransporte within each lessor.
                                bdsArrendatario.DetailsTable.Rows.Add(detailsRow)
                            Next

                        End If

                        ' The header row is added only after all its detail rows, so if a detail
                        ' add throws, the detail rows already added stay in DetailsTable while
                        ' this header never reaches HeaderTable.
                        bdsArrendatario.HeaderTable.Rows.Add(drArrendatario)
                    End If

                Next
            End If
        Catch ex As Exception
            ' A failure is rethrown without the method name, unlike the 3.0 and 3.1 lessor
            ' methods.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same mapping as ParseToDataTableArrendatario20 for the 3.0 complement; the two must stay in
    ''' step, since the same tables receive both versions.
    ''' </summary>
    Private Sub ParseToDataTableArrendatario30(ByRef bdsArrendatario As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        Try
            ' With FiguraTransporte set to Nothing, neither HeaderTable nor DetailsTable gains
            ' rows.
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte
                    If FiguraItem.TipoFigura = "03" Then
                        Dim drArrendatario As DataRow = bdsArrendatario.HeaderTable.NewRow()
                        ' Declared inside the If, so a lessor figure's details and header share
                        ' this value, and the next lessor figure starts with a new one.
                        Dim objid As Guid = Guid.NewGuid()
                        drArrendatario.BeginEdit()
                        drArrendatario("ParentCpGuid") = id
                        drArrendatario("row_guid") = objid.ToString()
                        drArrendatario("ComprobanteId") = ComprobanteId
                        drArrendatario("RFC") = FiguraItem.RFCFigura
                        drArrendatario("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drArrendatario("Nombre") = FiguraItem.NombreFigura
                        drArrendatario("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        drArrendatario("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        If Not FiguraItem.Domicilio Is Nothing Then
                            drArrendatario("Pais") = FiguraItem.Domicilio.Pais
                            drArrendatario("Calle") = FiguraItem.Domicilio.Calle
                            drArrendatario("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drArrendatario("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drArrendatario("Colonia") = FiguraItem.Domicilio.Colonia
                            drArrendatario("Localidad") = FiguraItem.Domicilio.Localidad
                            drArrendatario("Referencia") = FiguraItem.Domicilio.Referencia
                            drArrendatario("Municipio") = FiguraItem.Domicilio.Municipio
                            drArrendatario("Estado") = FiguraItem.Domicilio.Estado
                            drArrendatario("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        drArrendatario.EndEdit()

                        ' A Nothing PartesTransporte skips the details, and an empty list runs the
                        ' loop zero times. Both cases leave a header with no detail rows.
                        If Not FiguraItem.PartesTransporte Is Nothing Then

                            For Each detailsItem As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFiguraPartesTransporte In FiguraItem.PartesTransporte
                                Dim detailsRow As DataRow = bdsArrendatario.DetailsTable.NewRow()
                                detailsRow.BeginEdit()
                                ' Guid.ToString returns the same text on every call for one Guid,
                                ' so this value matches the row_guid written on the header above.
                                detailsRow("parent_row_guid") = objid.ToString()
                                detailsRow("ParteTransporteDet") = detailsItem.ParteTransporte
                                detailsRow.EndEdit()
                                ' Each detail row goes into DetailsTable of the same
                                ' CLS_BookDataset passed in, so the header and detail tables for a
                                ' lessor always come from one object.
                                bdsArrendatario.DetailsTable.Rows.Add(detailsRow)
                            Next

                        End If

                        bdsArrendatario.HeaderTable.Rows.Add(drArrendatario)
                    End If

                Next
            End If
        Catch ex As Exception
            ' Callers see "ParseToDataTableArrendatario30: " followed by the inner message.
            Throw New Exception("ParseToDataTableArrendatario30: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same mapping as ParseToDataTableArrendatario20 for the 3.1 complement; errors are prefixed
    ''' with the method name.
    ''' </summary>
    Private Sub ParseToDataTableArrendatario31(ByRef bdsArrendatario As CLS_BookDataset, ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte, ByVal ComprobanteId As Decimal, id As String)
        Try
            If Not CartaporteInfo.FiguraTransporte Is Nothing Then
                ' The element type comes from CartaPorte31, and the members read are those of the
                ' 2.0 and 3.0 lessor loops.
                For Each FiguraItem As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte
                    If FiguraItem.TipoFigura = "03" Then
                        Dim drArrendatario As DataRow = bdsArrendatario.HeaderTable.NewRow()
                        ' There is one Guid per "03" figure, and it is used for both the header
                        ' row_guid and each detail parent_row_guid of that figure.
                        Dim objid As Guid = Guid.NewGuid()
                        drArrendatario.BeginEdit()
                        drArrendatario("ParentCpGuid") = id
                        drArrendatario("row_guid") = objid.ToString()
                        drArrendatario("ComprobanteId") = ComprobanteId
                        drArrendatario("RFC") = FiguraItem.RFCFigura
                        drArrendatario("ResidenciaFiscal") = FiguraItem.ResidenciaFiscalFigura
                        drArrendatario("Nombre") = FiguraItem.NombreFigura
                        drArrendatario("NumRegIdTrib") = FiguraItem.NumRegIdTribFigura
                        ' Extranjero depends only on NumRegIdTribFigura here as well, so the
                        ' lessor flag agrees with the flag the same figure would get as an
                        ' operator.
                        drArrendatario("Extranjero") = If(String.IsNullOrWhiteSpace(FiguraItem.NumRegIdTribFigura), False, True)
                        If Not FiguraItem.Domicilio Is Nothing Then
                            drArrendatario("Pais") = FiguraItem.Domicilio.Pais
                            drArrendatario("Calle") = FiguraItem.Domicilio.Calle
                            drArrendatario("NumeroExterior") = FiguraItem.Domicilio.NumeroExterior
                            drArrendatario("NumeroInterior") = FiguraItem.Domicilio.NumeroInterior
                            drArrendatario("Colonia") = FiguraItem.Domicilio.Colonia
                            drArrendatario("Localidad") = FiguraItem.Domicilio.Localidad
                            drArrendatario("Referencia") = FiguraItem.Domicilio.Referencia
                            drArrendatario("Municipio") = FiguraItem.Domicilio.Municipio
                            drArrendatario("Estado") = FiguraItem.Domicilio.Estado
                            drArrendatario("CodigoPostal") = FiguraItem.Domicilio.CodigoPostal
                        End If
                        drArrendatario.EndEdit()

                        ' A Nothing PartesTransporte and an empty one give the same result: a
                        ' lessor header with no detail rows.
                        If Not FiguraItem.PartesTransporte Is Nothing Then

                            ' The detail element type is the 3.1 PartesTransporte class, and only
                            ' its ParteTransporte member is read.
                            For Each detailsItem As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte In FiguraItem.PartesTransporte
                                Dim detailsRow As DataRow = bdsArrendatario.DetailsTable.NewRow()
                                detailsRow.BeginEdit()
                                ' The link is by text, so the header's row_guid and this column
                                ' must be compared as strings wherever the two tables are joined.
                                detailsRow("parent_row_guid") = objid.ToString()
                                detailsRow("ParteTransporteDet") = detailsItem.ParteTransporte
                                detailsRow.EndEdit()
                                bdsArrendatario.DetailsTable.Rows.Add(detailsRow)
                            Next

                        End If

                        ' The header is attached last for each lessor, so when the loop finishes
                        ' normally, every detail row added has its header in HeaderTable.
                        bdsArrendatario.HeaderTable.Rows.Add(drArrendatario)
                    End If

                Next
            End If
        Catch ex As Exception
            ' The message carries the prefix "ParseToDataTableArrendatario31: ", while a 2.0
            ' lessor failure passes on the inner message alone.
            Throw New Exception("ParseToDataTableArrendatario31: " + ex.Message)
        End Try

    End Sub
#End Region

End Class
