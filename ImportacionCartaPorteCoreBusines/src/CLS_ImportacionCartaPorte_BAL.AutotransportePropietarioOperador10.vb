' Copies parsed carta porte complement objects into the header and detail DataTables of
' CLS_BookDataset instances. There is one method per section and per schema namespace: the
' unsuffixed CartaPorte namespace, CartaPorte20, CartaPorte30 and CartaPorte31. Every header row
' carries the caller's id as ParentCpGuid and its ComprobanteId, which ties together the vehicle,
' owner and driver rows of one complement. Headers that have children get a fresh GUID string in
' row_guid, and each detail row repeats it in parent_row_guid, the only link between the two
' tables. The methods only append rows, so calling one twice for the same complement adds a second
' set.
Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos.CartaPorte
Imports CFDLib.Entities.Complementos.CartaPorte20
Imports CFDLib.Entities.Complementos.CartaPorte30
Imports CFDLib.Entities.Complementos.CartaPorte31
Imports CFDLib.Extensions
Imports CFDLib.Common.Library
Imports CartaPorteCore.BusinessLayer
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer


Partial Public Class CLS_ImportacionCartaPorte_BAL
    ''' <summary>
    ''' Writes the vehicle section of an unsuffixed-namespace complement as one header row plus one
    ''' detail row per trailer. When AutotransporteFederal is Nothing, nothing is added. Mercancias
    ''' and IdentificacionVehicular are read without a Nothing check, so if either is missing, the
    ''' resulting NullReferenceException is caught below and rethrown, and no header row is added.
    ''' </summary>
    Private Sub ParseToDataTableTransporteFederal(ByRef bdsAutoTransporteFederal As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            If IsNothing(CartaporteInfo.Mercancias.AutotransporteFederal) = False Then
                ' The key is created before the header is filled so the same string can be stamped
                ' on every trailer row below. A new GUID per call means two calls for one
                ' complement produce two unrelated headers, each with its own trailers.
                Dim row_guid_key As String = System.Guid.NewGuid().ToString()

                ' NewRow returns a detached row with HeaderTable's columns and defaults. It is not
                ' part of the table until Rows.Add, so an exception while filling it leaves
                ' HeaderTable without a half-filled header.
                Dim rowAutoTransporteFederal As DataRow = bdsAutoTransporteFederal.HeaderTable.NewRow

                rowAutoTransporteFederal.BeginEdit()
                rowAutoTransporteFederal.Item("ParentCpGuid") = id
                rowAutoTransporteFederal.Item("row_guid") = row_guid_key
                rowAutoTransporteFederal.Item("ComprobanteId") = ComprobanteId
                ' Every column name used with Item must exist in the table's schema; an unknown
                ' name makes Item throw ArgumentException, which the Catch turns into a plain
                ' Exception with the same message.
                rowAutoTransporteFederal.Item("PermisoSCT") = CartaporteInfo.Mercancias.AutotransporteFederal.PermSCT
                rowAutoTransporteFederal.Item("NumPermisoSCT") = CartaporteInfo.Mercancias.AutotransporteFederal.NumPermisoSCT
                rowAutoTransporteFederal.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.AutotransporteFederal.NumPolizaSeguro
                rowAutoTransporteFederal.Item("NombreAseguradora") = CartaporteInfo.Mercancias.AutotransporteFederal.NombreAseg
                ' These three vehicle columns are filled by every vehicle method in this file; the
                ' newer schemas read them from Autotransporte instead of AutotransporteFederal.
                rowAutoTransporteFederal.Item("ConfigVehicular") = CartaporteInfo.Mercancias.AutotransporteFederal.IdentificacionVehicular.ConfigVehicular
                rowAutoTransporteFederal.Item("PlacaVM") = CartaporteInfo.Mercancias.AutotransporteFederal.IdentificacionVehicular.PlacaVM
                rowAutoTransporteFederal.Item("AnioModeloVM") = CartaporteInfo.Mercancias.AutotransporteFederal.IdentificacionVehicular.AnioModeloVM

                rowAutoTransporteFederal.EndEdit()

                ' The header is added before any trailer row, so by the time detail rows carry
                ' row_guid_key their parent already sits in HeaderTable.
                bdsAutoTransporteFederal.HeaderTable.Rows.Add(rowAutoTransporteFederal)

                ' Remolques may be Nothing or empty, and in both cases the header stays without
                ' detail rows. Example: two trailers give two DetailsTable rows, both with
                ' parent_row_guid equal to this header's row_guid.
                If IsNothing(CartaporteInfo.Mercancias.AutotransporteFederal.Remolques) = False Then
                    For Each remolq As CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasAutotransporteFederalRemolque In CartaporteInfo.Mercancias.AutotransporteFederal.Remolques
                        ' Trailer rows carry only Placa, SubTipoRemolque and the parent link, with
                        ' no ParentCpGuid or ComprobanteId. They reach their complement only
                        ' through the header they point to.
                        Dim rowDetsAutoTransporteFederalRemolq As DataRow = bdsAutoTransporteFederal.DetailsTable.NewRow
                        rowDetsAutoTransporteFederalRemolq.BeginEdit()
                        rowDetsAutoTransporteFederalRemolq.Item("Placa") = remolq.Placa
                        rowDetsAutoTransporteFederalRemolq.Item("SubTipoRemolque") = remolq.SubTipoRem
                        'Se completa el parent_row_guid'
                        rowDetsAutoTransporteFederalRemolq.Item("parent_row_guid") = row_guid_key
                        rowDetsAutoTransporteFederalRemolq.EndEdit()
                        ' Rows are added one by one, so if a later trailer throws, the header and
                        ' the trailer rows already added stay in the dataset; nothing is removed
                        ' on failure.
                        bdsAutoTransporteFederal.DetailsTable.Rows.Add(rowDetsAutoTransporteFederalRemolq)
                    Next
                End If

            End If
        Catch ex As Exception
            ' Only ex.Message is passed on: the caller receives a plain Exception without the
            ' original type or an InnerException, so failures here can be told apart only by their
            ' text.
            Throw New Exception(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Handles CartaPorte20 objects with the same flow as ParseToDataTableTransporteFederal, but
    ''' reads from Autotransporte and its Seguros block. Seguros and IdentificacionVehicular are
    ''' dereferenced without a Nothing check, so a complement lacking either one is rethrown as an
    ''' exception before the header row is added.
    ''' </summary>
    Private Sub ParseToDataTableAutoTransporte20(ByRef bdsAutoTransporteFederal As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            If IsNothing(CartaporteInfo.Mercancias.Autotransporte) = False Then
                Dim row_guid_key As String = System.Guid.NewGuid().ToString()

                Dim rowAutoTransporteFederal As DataRow = bdsAutoTransporteFederal.HeaderTable.NewRow

                rowAutoTransporteFederal.BeginEdit()
                rowAutoTransporteFederal.Item("ParentCpGuid") = id
                rowAutoTransporteFederal.Item("row_guid") = row_guid_key
                rowAutoTransporteFederal.Item("ComprobanteId") = ComprobanteId
                rowAutoTransporteFederal.Item("PermisoSCT") = CartaporteInfo.Mercancias.Autotransporte.PermSCT
                rowAutoTransporteFederal.Item("NumPermisoSCT") = CartaporteInfo.Mercancias.Autotransporte.NumPermisoSCT
                ' The civil-liability insurer and policy go into NombreAseguradora and
                ' NumPolizaSeguro, the same columns the unsuffixed path fills from NombreAseg and
                ' NumPolizaSeguro, so one header layout serves every schema version.
                rowAutoTransporteFederal.Item("NombreAseguradora") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraRespCivil
                rowAutoTransporteFederal.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaRespCivil
                'Campos nuevos version 2.0
                rowAutoTransporteFederal.Item("AseguraMedAmbiente") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente
                rowAutoTransporteFederal.Item("PolizaMedAmbiente") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente
                rowAutoTransporteFederal.Item("AseguraCarga") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraCarga
                rowAutoTransporteFederal.Item("PolizaCarga") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaCarga

                ' PrimaSeguro is written only when its CStr form is neither Nothing, empty nor all
                ' whitespace. Otherwise the column keeps what NewRow gave it, which is the
                ' column's default. If the property is a String, CStr(Nothing) yields Nothing and
                ' the write is skipped.
                If Not String.IsNullOrWhiteSpace(CStr(CartaporteInfo.Mercancias.Autotransporte.Seguros.PrimaSeguro)) Then
                    rowAutoTransporteFederal.Item("PrimaSeguro") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PrimaSeguro
                End If

                ' The vehicle identification columns are written after the insurance block; their
                ' order does not matter until EndEdit, since the row is still detached.
                rowAutoTransporteFederal.Item("ConfigVehicular") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular
                rowAutoTransporteFederal.Item("PlacaVM") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM
                rowAutoTransporteFederal.Item("AnioModeloVM") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM

                rowAutoTransporteFederal.EndEdit()

                ' As in the unsuffixed method, the header is attached before its trailers so each
                ' detail row's parent already exists in HeaderTable.
                bdsAutoTransporteFederal.HeaderTable.Rows.Add(rowAutoTransporteFederal)

                ' Trailer handling mirrors the unsuffixed method with only the element type
                ' changed, so trailer rows from every version land in the same DetailsTable
                ' columns.
                If IsNothing(CartaporteInfo.Mercancias.Autotransporte.Remolques) = False Then
                    For Each remolq As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteRemolque In CartaporteInfo.Mercancias.Autotransporte.Remolques
                        Dim rowDetsAutoTransporteFederalRemolq As DataRow = bdsAutoTransporteFederal.DetailsTable.NewRow
                        rowDetsAutoTransporteFederalRemolq.BeginEdit()
                        rowDetsAutoTransporteFederalRemolq.Item("Placa") = remolq.Placa
                        rowDetsAutoTransporteFederalRemolq.Item("SubTipoRemolque") = remolq.SubTipoRem
                        'Se completa el parent_row_guid'
                        rowDetsAutoTransporteFederalRemolq.Item("parent_row_guid") = row_guid_key
                        rowDetsAutoTransporteFederalRemolq.EndEdit()
                        bdsAutoTransporteFederal.DetailsTable.Rows.Add(rowDetsAutoTransporteFederalRemolq)
                    Next
                End If

            End If
        Catch ex As Exception
            ' Message-only rethrow with no method-name prefix, so a failure here reads the same as
            ' one in the other vehicle methods.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' CartaPorte30 variant of the vehicle parse. It writes the same columns as
    ''' ParseToDataTableAutoTransporte20 and additionally fills PesoBrutoVehicular from
    ''' IdentificacionVehicular.
    ''' </summary>
    Private Sub ParseToDataTableAutoTransporte30(ByRef bdsAutoTransporteFederal As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            If IsNothing(CartaporteInfo.Mercancias.Autotransporte) = False Then
                Dim row_guid_key As String = System.Guid.NewGuid().ToString()

                Dim rowAutoTransporteFederal As DataRow = bdsAutoTransporteFederal.HeaderTable.NewRow

                rowAutoTransporteFederal.BeginEdit()
                rowAutoTransporteFederal.Item("ParentCpGuid") = id
                rowAutoTransporteFederal.Item("row_guid") = row_guid_key
                rowAutoTransporteFederal.Item("ComprobanteId") = ComprobanteId
                rowAutoTransporteFederal.Item("PermisoSCT") = CartaporteInfo.Mercancias.Autotransporte.PermSCT
                rowAutoTransporteFederal.Item("NumPermisoSCT") = CartaporteInfo.Mercancias.Autotransporte.NumPermisoSCT
                rowAutoTransporteFederal.Item("NombreAseguradora") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraRespCivil
                rowAutoTransporteFederal.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaRespCivil
                'Campos nuevos versión 3.0
                rowAutoTransporteFederal.Item("AseguraMedAmbiente") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente
                rowAutoTransporteFederal.Item("PolizaMedAmbiente") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente
                rowAutoTransporteFederal.Item("AseguraCarga") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraCarga
                rowAutoTransporteFederal.Item("PolizaCarga") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaCarga

                ' CStr runs before the blank check, so a value CStr cannot convert raises
                ' InvalidCastException inside the Try and is rethrown like any other failure.
                If Not String.IsNullOrWhiteSpace(CStr(CartaporteInfo.Mercancias.Autotransporte.Seguros.PrimaSeguro)) Then
                    rowAutoTransporteFederal.Item("PrimaSeguro") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PrimaSeguro
                End If


                rowAutoTransporteFederal.Item("ConfigVehicular") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular
                rowAutoTransporteFederal.Item("PlacaVM") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM
                rowAutoTransporteFederal.Item("AnioModeloVM") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM
                ' PesoBrutoVehicular is the only header column here that the 2.0 and unsuffixed
                ' vehicle methods never write; their rows leave it at its column default.
                rowAutoTransporteFederal.Item("PesoBrutoVehicular") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.PesoBrutoVehicular

                rowAutoTransporteFederal.EndEdit()

                ' Once added, the header's row_guid becomes the value every trailer row below
                ' points at through parent_row_guid.
                bdsAutoTransporteFederal.HeaderTable.Rows.Add(rowAutoTransporteFederal)

                If IsNothing(CartaporteInfo.Mercancias.Autotransporte.Remolques) = False Then
                    For Each remolq As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasAutotransporteRemolque In CartaporteInfo.Mercancias.Autotransporte.Remolques
                        Dim rowDetsAutoTransporteFederalRemolq As DataRow = bdsAutoTransporteFederal.DetailsTable.NewRow
                        rowDetsAutoTransporteFederalRemolq.BeginEdit()
                        rowDetsAutoTransporteFederalRemolq.Item("Placa") = remolq.Placa
                        rowDetsAutoTransporteFederalRemolq.Item("SubTipoRemolque") = remolq.SubTipoRem
                        'Se completa el parent_row_guid'
                        rowDetsAutoTransporteFederalRemolq.Item("parent_row_guid") = row_guid_key
                        rowDetsAutoTransporteFederalRemolq.EndEdit()
                        ' DetailsTable receives trailer rows from whichever vehicle method ran;
                        ' they are told apart only by parent_row_guid, never by schema version.
                        bdsAutoTransporteFederal.DetailsTable.Rows.Add(rowDetsAutoTransporteFederalRemolq)
                    Next
                End If

            End If
        Catch ex As Exception
            ' Same message-only rethrow as the other vehicle methods.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' CartaPorte31 variant whose body matches ParseToDataTableAutoTransporte30 line for line,
    ''' differing only in the entity types. Both newer methods therefore write the same header and
    ''' trailer columns, including PesoBrutoVehicular.
    ''' </summary>
    Private Sub ParseToDataTableAutoTransporte31(ByRef bdsAutoTransporteFederal As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            If IsNothing(CartaporteInfo.Mercancias.Autotransporte) = False Then
                Dim row_guid_key As String = System.Guid.NewGuid().ToString()

                Dim rowAutoTransporteFederal As DataRow = bdsAutoTransporteFederal.HeaderTable.NewRow

                rowAutoTransporteFederal.BeginEdit()
                rowAutoTransporteFederal.Item("ParentCpGuid") = id
                rowAutoTransporteFederal.Item("row_guid") = row_guid_key
                rowAutoTransporteFederal.Item("ComprobanteId") = ComprobanteId
                rowAutoTransporteFederal.Item("PermisoSCT") = CartaporteInfo.Mercancias.Autotransporte.PermSCT
                rowAutoTransporteFederal.Item("NumPermisoSCT") = CartaporteInfo.Mercancias.Autotransporte.NumPermisoSCT
                rowAutoTransporteFederal.Item("NombreAseguradora") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraRespCivil
                rowAutoTransporteFederal.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaRespCivil
                'Campos nuevos versión 3.1
                rowAutoTransporteFederal.Item("AseguraMedAmbiente") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente
                rowAutoTransporteFederal.Item("PolizaMedAmbiente") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente
                rowAutoTransporteFederal.Item("AseguraCarga") = CartaporteInfo.Mercancias.Autotransporte.Seguros.AseguraCarga
                rowAutoTransporteFederal.Item("PolizaCarga") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PolizaCarga

                ' As in the 3.0 method, a blank PrimaSeguro leaves the column at its default
                ' rather than writing an empty string.
                If Not String.IsNullOrWhiteSpace(CStr(CartaporteInfo.Mercancias.Autotransporte.Seguros.PrimaSeguro)) Then
                    rowAutoTransporteFederal.Item("PrimaSeguro") = CartaporteInfo.Mercancias.Autotransporte.Seguros.PrimaSeguro
                End If


                rowAutoTransporteFederal.Item("ConfigVehicular") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular
                rowAutoTransporteFederal.Item("PlacaVM") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM
                rowAutoTransporteFederal.Item("AnioModeloVM") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM
                rowAutoTransporteFederal.Item("PesoBrutoVehicular") = CartaporteInfo.Mercancias.Autotransporte.IdentificacionVehicular.PesoBrutoVehicular

                rowAutoTransporteFederal.EndEdit()

                ' The header must be in HeaderTable before the loop below, because each trailer
                ' row copies its row_guid.
                bdsAutoTransporteFederal.HeaderTable.Rows.Add(rowAutoTransporteFederal)

                If IsNothing(CartaporteInfo.Mercancias.Autotransporte.Remolques) = False Then
                    ' Example: a complement with one trailer adds exactly one detail row; with
                    ' Remolques Nothing, the loop is never entered.
                    For Each remolq As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteRemolque In CartaporteInfo.Mercancias.Autotransporte.Remolques
                        Dim rowDetsAutoTransporteFederalRemolq As DataRow = bdsAutoTransporteFederal.DetailsTable.NewRow
                        rowDetsAutoTransporteFederalRemolq.BeginEdit()
                        rowDetsAutoTransporteFederalRemolq.Item("Placa") = remolq.Placa
                        rowDetsAutoTransporteFederalRemolq.Item("SubTipoRemolque") = remolq.SubTipoRem
                        'Se completa el parent_row_guid'
                        rowDetsAutoTransporteFederalRemolq.Item("parent_row_guid") = row_guid_key
                        rowDetsAutoTransporteFederalRemolq.EndEdit()
                        bdsAutoTransporteFederal.DetailsTable.Rows.Add(rowDetsAutoTransporteFederalRemolq)
                    Next
                End If

            End If
        Catch ex As Exception
            ' Rethrown with only the original message, like the 3.0 vehicle method.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes owner rows for unsuffixed complements: one HeaderTable row per entry in
    ''' FiguraTransporte.Propietario, and none when that list is Nothing or empty. These rows get no
    ''' row_guid, and no DetailsTable rows are written. FiguraTransporte itself is read without a
    ''' check, so a Nothing there is rethrown as an exception.
    ''' </summary>
    Private Sub ParseToDataTablePropietario(ByRef bdsPropietario As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            'Agregar los datos fiscales del Propietario a la transaccion
            If IsNothing(CartaporteInfo.FiguraTransporte.Propietario) = False Then
                For Each prop As CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransportePropietario In CartaporteInfo.FiguraTransporte.Propietario
                    Dim rowPropietario As DataRow = bdsPropietario.HeaderTable.NewRow

                    rowPropietario.BeginEdit()
                    ' All owners of one complement share the same ParentCpGuid and ComprobanteId;
                    ' nothing else on the row distinguishes them besides their own data.
                    rowPropietario.Item("ParentCpGuid") = id
                    rowPropietario.Item("ComprobanteId") = ComprobanteId
                    rowPropietario.Item("RFC") = prop.RFCPropietario
                    rowPropietario.Item("ResidenciaFiscal") = prop.ResidenciaFiscalPropietario
                    rowPropietario.Item("Nombre") = prop.NombrePropietario
                    rowPropietario.Item("NumRegIdTrib") = prop.NumRegIdTribPropietario
                    ' Extranjero is True exactly when NumRegIdTribPropietario has non-blank text.
                    ' For example, "X123" gives True, while Nothing, "" or "   " give False;
                    ' ResidenciaFiscalPropietario is not consulted.
                    rowPropietario.Item("Extranjero") = If(String.IsNullOrWhiteSpace(prop.NumRegIdTribPropietario), False, True)
                    ' DomicilioEspecificado records only whether an address object was present,
                    ' even if all its fields are empty. The newer-schema owner methods do not
                    ' write this column.
                    rowPropietario.Item("DomicilioEspecificado") = If(IsNothing(prop.Domicilio), False, True)

                    ' Without an address, the ten address columns keep their NewRow defaults
                    ' instead of being set to empty strings.
                    If Not IsNothing(prop.Domicilio) Then
                        rowPropietario.Item("Pais") = prop.Domicilio.Pais
                        rowPropietario.Item("Calle") = prop.Domicilio.Calle
                        rowPropietario.Item("NumeroExterior") = prop.Domicilio.NumeroExterior
                        rowPropietario.Item("NumeroInterior") = prop.Domicilio.NumeroInterior
                        rowPropietario.Item("Colonia") = prop.Domicilio.Colonia
                        rowPropietario.Item("Localidad") = prop.Domicilio.Localidad
                        rowPropietario.Item("Referencia") = prop.Domicilio.Referencia
                        rowPropietario.Item("Municipio") = prop.Domicilio.Municipio
                        rowPropietario.Item("Estado") = prop.Domicilio.Estado
                        rowPropietario.Item("CodigoPostal") = prop.Domicilio.CodigoPostal
                    End If

                    rowPropietario.EndEdit()
                    ' Each owner row is added as soon as it is filled, so if a later owner throws,
                    ' the earlier rows stay in HeaderTable.
                    bdsPropietario.HeaderTable.Rows.Add(rowPropietario)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' CartaPorte20 owner parse: walks every figure in FiguraTransporte, keeps only those whose
    ''' TipoFigura is "02", and writes a header row for each plus one detail row per transport part.
    ''' Unlike the unsuffixed version, each header gets a row_guid, and DomicilioEspecificado is not
    ''' written.
    ''' </summary>
    Private Sub ParseToDataTablePropietario20(ByRef bdsPropietario As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            'Agregar los datos fiscales del Propietario a la transaccion
            If IsNothing(CartaporteInfo.FiguraTransporte) = False Then
                For Each prop As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte

                    ' VB string equality treats Nothing as "", so a figure with no TipoFigura is
                    ' skipped rather than throwing. For example, "02" matches, while "2" or " 02"
                    ' do not.
                    If prop.TipoFigura = "02" Then
                        Dim rowPropietario As DataRow = bdsPropietario.HeaderTable.NewRow
                        ' A new key is created per matching figure. Two "02" figures give two
                        ' headers with different row_guid values, each owning only its own parts.
                        Dim row_guid_key As String = System.Guid.NewGuid().ToString()
                        rowPropietario.BeginEdit()
                        rowPropietario.Item("ParentCpGuid") = id
                        rowPropietario.Item("row_guid") = row_guid_key
                        rowPropietario.Item("ComprobanteId") = ComprobanteId
                        rowPropietario.Item("RFC") = prop.RFCFigura
                        rowPropietario.Item("ResidenciaFiscal") = prop.ResidenciaFiscalFigura
                        rowPropietario.Item("Nombre") = prop.NombreFigura
                        rowPropietario.Item("NumRegIdTrib") = prop.NumRegIdTribFigura
                        ' Same Extranjero rule as the unsuffixed owner method: True only when the
                        ' registration number has non-blank text.
                        rowPropietario.Item("Extranjero") = If(String.IsNullOrWhiteSpace(prop.NumRegIdTribFigura), False, True)
                        If Not IsNothing(prop.Domicilio) Then
                            rowPropietario.Item("Pais") = prop.Domicilio.Pais
                            rowPropietario.Item("Calle") = prop.Domicilio.Calle
                            rowPropietario.Item("NumeroExterior") = prop.Domicilio.NumeroExterior
                            rowPropietario.Item("NumeroInterior") = prop.Domicilio.NumeroInterior
                            rowPropietario.Item("Colonia") = prop.Domicilio.Colonia
                            rowPropietario.Item("Localidad") = prop.Domicilio.Localidad
                            rowPropietario.Item("Referencia") = prop.Domicilio.Referencia
                            rowPropietario.Item("Municipio") = prop.Domicilio.Municipio
                            rowPropietario.Item("Estado") = prop.Domicilio.Estado
                            rowPropietario.Item("CodigoPostal") = prop.Domicilio.CodigoPostal
                        End If

                        ' The header is closed here but not yet added. Its parts go into
                        ' DetailsTable first, so for a moment the detail rows point at a row_guid
                        ' that is not yet in HeaderTable.
                        rowPropietario.EndEdit()
                        'se agrega parte transporte
                        If Not IsNothing(prop.PartesTransporte) Then
                            For Each part As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte In prop.PartesTransporte
                                Dim rowPropietarioParts As DataRow = bdsPropietario.DetailsTable.NewRow
                                rowPropietarioParts.BeginEdit()
                                rowPropietarioParts.Item("parent_row_guid") = row_guid_key
                                rowPropietarioParts.Item("ParteTransporteDet") = part.ParteTransporte
                                rowPropietarioParts.EndEdit()

                                ' If PartesTransporte holds three entries, three rows are added
                                ' here, each with this header's row_guid and its own
                                ' ParteTransporte value in ParteTransporteDet.
                                bdsPropietario.DetailsTable.Rows.Add(rowPropietarioParts)
                            Next
                        End If
                        ' The header is added only after all its parts. If a part throws, the
                        ' parts already in DetailsTable stay while this header is never added, so
                        ' those detail rows have no matching parent row.
                        bdsPropietario.HeaderTable.Rows.Add(rowPropietario)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Rethrown with only the original message and no method-name prefix.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' CartaPorte30 owner parse, identical to ParseToDataTablePropietario20 except for the entity
    ''' types and the prefixed error message.
    ''' </summary>
    Private Sub ParseToDataTablePropietario30(ByRef bdsPropietario As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            'Agregar los datos fiscales del Propietario a la transaccion
            If IsNothing(CartaporteInfo.FiguraTransporte) = False Then
                For Each prop As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte

                    ' Figures of any other TipoFigura are ignored here, so a complement whose
                    ' figures are all of other types adds no rows at all.
                    If prop.TipoFigura = "02" Then
                        Dim rowPropietario As DataRow = bdsPropietario.HeaderTable.NewRow
                        Dim row_guid_key As String = System.Guid.NewGuid().ToString()
                        rowPropietario.BeginEdit()
                        rowPropietario.Item("ParentCpGuid") = id
                        rowPropietario.Item("row_guid") = row_guid_key
                        rowPropietario.Item("ComprobanteId") = ComprobanteId
                        rowPropietario.Item("RFC") = prop.RFCFigura
                        rowPropietario.Item("ResidenciaFiscal") = prop.ResidenciaFiscalFigura
                        rowPropietario.Item("Nombre") = prop.NombreFigura
                        rowPropietario.Item("NumRegIdTrib") = prop.NumRegIdTribFigura
                        rowPropietario.Item("Extranjero") = If(String.IsNullOrWhiteSpace(prop.NumRegIdTribFigura), False, True)
                        If Not IsNothing(prop.Domicilio) Then
                            rowPropietario.Item("Pais") = prop.Domicilio.Pais
                            rowPropietario.Item("Calle") = prop.Domicilio.Calle
                            rowPropietario.Item("NumeroExterior") = prop.Domicilio.NumeroExterior
                            rowPropietario.Item("NumeroInterior") = prop.Domicilio.NumeroInterior
                            rowPropietario.Item("Colonia") = prop.Domicilio.Colonia
                            rowPropietario.Item("Localidad") = prop.Domicilio.Localidad
                            rowPropietario.Item("Referencia") = prop.Domicilio.Referencia
                            rowPropietario.Item("Municipio") = prop.Domicilio.Municipio
                            rowPropietario.Item("Estado") = prop.Domicilio.Estado
                            rowPropietario.Item("CodigoPostal") = prop.Domicilio.CodigoPostal
                        End If

                        ' As in the 2.0 method, the parts loop below runs before this header is
                        ' attached to HeaderTable.
                        rowPropietario.EndEdit()
                        'se agrega parte transporte
                        If Not IsNothing(prop.PartesTransporte) Then
                            For Each part As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteTiposFiguraPartesTransporte In prop.PartesTransporte
                                Dim rowPropietarioParts As DataRow = bdsPropietario.DetailsTable.NewRow
                                rowPropietarioParts.BeginEdit()
                                rowPropietarioParts.Item("parent_row_guid") = row_guid_key
                                rowPropietarioParts.Item("ParteTransporteDet") = part.ParteTransporte
                                rowPropietarioParts.EndEdit()

                                bdsPropietario.DetailsTable.Rows.Add(rowPropietarioParts)
                            Next
                        End If
                        ' Attached last, after all its parts; the same ordering consequences as in
                        ' the 2.0 method apply on failure.
                        bdsPropietario.HeaderTable.Rows.Add(rowPropietario)
                    End If
                Next
            End If
        Catch ex As Exception
            ' The method name is prepended to the original text, so a caller sees
            ' "ParseToDataTablePropietario30: " followed by the message of whatever failed inside.
            Throw New Exception("ParseToDataTablePropietario30: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' CartaPorte31 owner parse, identical to ParseToDataTablePropietario30 apart from the entity
    ''' types and the method name in the error prefix.
    ''' </summary>
    Private Sub ParseToDataTablePropietario31(ByRef bdsPropietario As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            'Agregar los datos fiscales del Propietario a la transaccion
            If IsNothing(CartaporteInfo.FiguraTransporte) = False Then
                For Each prop As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFigura In CartaporteInfo.FiguraTransporte

                    If prop.TipoFigura = "02" Then
                        Dim rowPropietario As DataRow = bdsPropietario.HeaderTable.NewRow
                        ' One key per matching figure, shared by that figure's header and all of
                        ' its part rows.
                        Dim row_guid_key As String = System.Guid.NewGuid().ToString()
                        rowPropietario.BeginEdit()
                        rowPropietario.Item("ParentCpGuid") = id
                        rowPropietario.Item("row_guid") = row_guid_key
                        rowPropietario.Item("ComprobanteId") = ComprobanteId
                        rowPropietario.Item("RFC") = prop.RFCFigura
                        rowPropietario.Item("ResidenciaFiscal") = prop.ResidenciaFiscalFigura
                        rowPropietario.Item("Nombre") = prop.NombreFigura
                        rowPropietario.Item("NumRegIdTrib") = prop.NumRegIdTribFigura
                        rowPropietario.Item("Extranjero") = If(String.IsNullOrWhiteSpace(prop.NumRegIdTribFigura), False, True)
                        If Not IsNothing(prop.Domicilio) Then
                            rowPropietario.Item("Pais") = prop.Domicilio.Pais
                            rowPropietario.Item("Calle") = prop.Domicilio.Calle
                            rowPropietario.Item("NumeroExterior") = prop.Domicilio.NumeroExterior
                            rowPropietario.Item("NumeroInterior") = prop.Domicilio.NumeroInterior
                            rowPropietario.Item("Colonia") = prop.Domicilio.Colonia
                            rowPropietario.Item("Localidad") = prop.Domicilio.Localidad
                            rowPropietario.Item("Referencia") = prop.Domicilio.Referencia
                            rowPropietario.Item("Municipio") = prop.Domicilio.Municipio
                            rowPropietario.Item("Estado") = prop.Domicilio.Estado
                            rowPropietario.Item("CodigoPostal") = prop.Domicilio.CodigoPostal
                        End If

                        rowPropietario.EndEdit()
                        'se agrega parte transporte
                        If Not IsNothing(prop.PartesTransporte) Then
                            For Each part As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte In prop.PartesTransporte
                                Dim rowPropietarioParts As DataRow = bdsPropietario.DetailsTable.NewRow
                                rowPropietarioParts.BeginEdit()
                                rowPropietarioParts.Item("parent_row_guid") = row_guid_key
                                rowPropietarioParts.Item("ParteTransporteDet") = part.ParteTransporte
                                rowPropietarioParts.EndEdit()

                                bdsPropietario.DetailsTable.Rows.Add(rowPropietarioParts)
                            Next
                        End If
                        ' After this Add, the header and its parts are both present and linked
                        ' through row_guid and parent_row_guid.
                        bdsPropietario.HeaderTable.Rows.Add(rowPropietario)
                    End If
                Next
            End If
        Catch ex As Exception
            ' The prefix names this method, so failures here can be told apart from the 3.0 owner
            ' parse by their message.
            Throw New Exception("ParseToDataTablePropietario31: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one driver row per operator in the first Operadores entry of a version 1.0
    ''' complement, none when there is no Operadores. Each row gets its own row_guid, and no
    ''' detail rows are written.
    ''' </summary>
    Private Sub ParseToDataTableOperador(ByRef bdsOperador As CLS_BookDataset, CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte, ComprobanteId As Decimal, id As String)
        Try
            'Agregar los datos fiscales del Operador de la unidad a la transaccion
            If IsNothing(CartaporteInfo.FiguraTransporte.Operadores?.FirstOrDefault()) = False Then
                ' The ?. returns Nothing when Operadores is Nothing, and FirstOrDefault returns
                ' Nothing when the list is empty or its first entry is Nothing. All three cases
                ' skip the loop, so Operadores(0) is indexed only when it exists. FiguraTransporte
                ' itself has no ?. and a Nothing there is rethrown.
                For Each oper As CFDLib.Entities.Complementos.CartaPorte.CartaPorteFiguraTransporteOperadoresOperador In CartaporteInfo.FiguraTransporte.Operadores(0)
                    Dim rowOperador As DataRow = bdsOperador.HeaderTable.NewRow
                    Dim row_guid_key As String = System.Guid.NewGuid().ToString()
                    rowOperador.BeginEdit()
                    rowOperador.Item("ParentCpGuid") = id
                    rowOperador.Item("row_guid") = row_guid_key
                    rowOperador.Item("ComprobanteId") = ComprobanteId
                    rowOperador.Item("RFC") = oper.RFCOperador
                    rowOperador.Item("ResidenciaFiscal") = oper.ResidenciaFiscalOperador
                    rowOperador.Item("Nombre") = oper.NombreOperador
                    rowOperador.Item("NumRegIdTrib") = oper.NumRegIdTribOperador
                    ' NumLicencia is written only by this method in this file; owner rows never
                    ' set it.
                    rowOperador.Item("NumLicencia") = oper.NumLicencia
                    ' Extranjero and DomicilioEspecificado follow the same rules as in
                    ' ParseToDataTablePropietario: non-blank registration number, and presence of
                    ' an address object.
                    rowOperador.Item("Extranjero") = If(String.IsNullOrWhiteSpace(oper.NumRegIdTribOperador), False, True)
                    rowOperador.Item("DomicilioEspecificado") = If(IsNothing(oper.Domicilio), False, True)

                    If Not IsNothing(oper.Domicilio) Then
                        rowOperador.Item("Pais") = oper.Domicilio.Pais
                        rowOperador.Item("Calle") = oper.Domicilio.Calle
                        rowOperador.Item("NumeroExterior") = oper.Domicilio.NumeroExterior
                        rowOperador.Item("NumeroInterior") = oper.Domicilio.NumeroInterior
                        rowOperador.Item("Colonia") = oper.Domicilio.Colonia
                        rowOperador.Item("Localidad") = oper.Domicilio.Localidad
                        rowOperador.Item("Referencia") = oper.Domicilio.Referencia
                        rowOperador.Item("Municipio") = oper.Domicilio.Municipio
                        rowOperador.Item("Estado") = oper.Domicilio.Estado
                        rowOperador.Item("CodigoPostal") = oper.Domicilio.CodigoPostal
                    End If

                    rowOperador.EndEdit()

                    ' Each operator row is added right after it is filled, so if a later operator
                    ' throws, the earlier rows stay in HeaderTable.
                    bdsOperador.HeaderTable.Rows.Add(rowOperador)
                Next
            End If
        Catch ex As Exception
            ' Message-only rethrow, as in the other unprefixed methods.
            Throw New Exception(ex.Message)
        End Try

    End Sub

End Class
