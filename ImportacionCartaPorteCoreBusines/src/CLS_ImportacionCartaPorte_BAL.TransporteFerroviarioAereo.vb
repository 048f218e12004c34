' Copies the rail and air transport sections of a parsed carta porte into CLS_BookDataset tables.
' There is one method per entity namespace (CartaPorte, CartaPorte20, CartaPorte30, CartaPorte31)
' for each transport kind. A rail method writes a header row and its DerechosDePaso rows into one
' dataset, then a header row per Carro and its Contenedor rows into a second dataset, chaining the
' levels with new GUID strings in row_guid, ParentCpGuid and parent_row_guid. An air method writes
' one header row only. All of them attach their top row to the caller's record through id and
' ComprobanteId.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Partial Public Class CLS_ImportacionCartaPorte_BAL


    ''' <summary>
    ''' Rail importer for the CartaPorte namespace. bdsTransporteFerroViario gets one header row for
    ''' the rail block and one details row per DerechosDePaso. bdsTransporteFerroViarioCarro gets
    ''' one header row per Carro and one details row per Contenedor. The datasets are passed ByRef
    ''' but never reassigned here; only rows are added to their tables. Every column named below
    ''' must exist in the target table, or Item throws and the call fails through the Catch. Calling
    ''' it twice for the same document adds a second, separate set of rows with new GUIDs.
    ''' </summary>
    Private Sub ParseToDataTableTransporteFerroViario(ByRef bdsTransporteFerroViario As CLS_BookDataset,
                                            ByRef bdsTransporteFerroViarioCarro As CLS_BookDataset,
                                            CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte,
                                            ComprobanteId As Decimal,
                                            id As String)
        ' Any failure ends in the Catch below. That includes a missing column, or a
        ' NullReferenceException when CartaporteInfo or its Mercancias is Nothing. Rows already
        ' added to the tables before the failure are not removed, so a failure inside a loop
        ' leaves a partial tree.
        Try
            ' With no rail section, no rows are written to either dataset, and the caller gets no
            ' other signal than the unchanged tables.
            If (CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing) Then

                ' Key of the rail header row. It is reused as parent_row_guid on every
                ' DerechosDePaso row and as ParentCpGuid on every Carro row, so it must be created
                ' once, before both loops. Guid.ToString gives the 36-character hyphenated form.
                Dim parent_row_guid As String = Guid.NewGuid().ToString()
                Dim drTransporteFerroviarioRow As DataRow = bdsTransporteFerroViario.HeaderTable.NewRow()

                drTransporteFerroviarioRow.BeginEdit()
                ' ParentCpGuid links this row upward to the caller's carta porte record through
                ' id; the rows written below use the generated GUIDs instead.
                drTransporteFerroviarioRow.Item("ParentCpGuid") = id
                drTransporteFerroviarioRow.Item("row_guid") = parent_row_guid
                drTransporteFerroviarioRow.Item("ComprobanteId") = ComprobanteId
                drTransporteFerroviarioRow.Item("TipoDeServicio") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeServicio
                ' Only this namespace's version writes Concesionario; the 20, 30 and 31 versions
                ' write TipoDeTrafico in its place. The source property NombreAseg lands in the
                ' NombreAseguradora column, so the two names have to be kept matched by hand.
                drTransporteFerroviarioRow.Item("Concesionario") = CartaporteInfo.Mercancias.TransporteFerroviario.Concesionario
                drTransporteFerroviarioRow.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteFerroviario.NumPolizaSeguro
                drTransporteFerroviarioRow.Item("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteFerroviario.NombreAseg
                drTransporteFerroviarioRow.EndEdit()

                ' NewRow only builds a detached row with the table's schema; the row joins
                ' HeaderTable here, which is when the table's own constraints apply. A row must be
                ' added to the same table whose NewRow created it.
                bdsTransporteFerroViario.HeaderTable.Rows.Add(drTransporteFerroviarioRow)

                ' A Nothing collection is skipped and an empty one runs zero times; either way the
                ' header row above stays.
                If (CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso IsNot Nothing) Then
                    For Each DerechosDePaso As CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso In CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso
                        Dim drTransporteFerroviarioDerechosDePasoRow As DataRow = bdsTransporteFerroViario.DetailsTable.NewRow()
                        drTransporteFerroviarioDerechosDePasoRow.BeginEdit()

                        ' Details rows carry only the link to their header and their own values,
                        ' not ComprobanteId or id. To find them for a document you must go through
                        ' the header's row_guid.
                        drTransporteFerroviarioDerechosDePasoRow.Item("parent_row_guid") = parent_row_guid

                        drTransporteFerroviarioDerechosDePasoRow.Item("KilometrajePagado") = DerechosDePaso.KilometrajePagado
                        drTransporteFerroviarioDerechosDePasoRow.Item("TipoDerechoDePaso") = DerechosDePaso.TipoDerechoDePaso

                        drTransporteFerroviarioDerechosDePasoRow.EndEdit()
                        bdsTransporteFerroViario.DetailsTable.Rows.Add(drTransporteFerroviarioDerechosDePasoRow)
                    Next
                End If

                ' Carro rows go into the second dataset but still point back to the rail header in
                ' the first one, so both datasets are needed to rebuild the tree.
                If (CartaporteInfo.Mercancias.TransporteFerroviario.Carro IsNot Nothing) Then
                    For Each Carro As CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioCarro In CartaporteInfo.Mercancias.TransporteFerroviario.Carro
                        ' A fresh GUID is generated inside the loop for each Carro, so that each
                        ' car's containers attach to that car only. Example: with two cars, the
                        ' first holding three containers and the second none, the code writes two
                        ' Carro header rows with distinct GUIDs and three Contenedor rows that all
                        ' hold the first car's GUID.
                        Dim _row_guid As String = Guid.NewGuid().ToString()
                        Dim drTransporteFerroviarioCarroRow As DataRow = bdsTransporteFerroViarioCarro.HeaderTable.NewRow()

                        drTransporteFerroviarioCarroRow.BeginEdit()
                        ' ParentCpGuid here holds the rail header's row_guid, not the id argument.
                        ' The same column name therefore points to a different parent level in
                        ' this table than in the rail header table.
                        drTransporteFerroviarioCarroRow.Item("ParentCpGuid") = parent_row_guid
                        drTransporteFerroviarioCarroRow.Item("row_guid") = _row_guid
                        ' ComprobanteId is repeated on each Carro row, unlike on the details rows,
                        ' so cars can also be selected by document directly.
                        drTransporteFerroviarioCarroRow.Item("ComprobanteId") = ComprobanteId
                        drTransporteFerroviarioCarroRow.Item("TipoCarro") = Carro.TipoCarro
                        drTransporteFerroviarioCarroRow.Item("MatriculaCarro") = Carro.MatriculaCarro
                        drTransporteFerroviarioCarroRow.Item("GuiaCarro") = Carro.GuiaCarro
                        ' The tonnage is stored as read from the entity, with no conversion or
                        ' rounding here.
                        drTransporteFerroviarioCarroRow.Item("ToneladasNetasCarro") = Carro.ToneladasNetasCarro
                        drTransporteFerroviarioCarroRow.EndEdit()

                        bdsTransporteFerroViarioCarro.HeaderTable.Rows.Add(drTransporteFerroviarioCarroRow)

                        ' Same null guard as for DerechosDePaso: a car without Contenedor still
                        ' keeps its own header row.
                        If (Carro.Contenedor IsNot Nothing) Then
                            For Each Contenedor As CFDLib.Entities.Complementos.CartaPorte.CartaPorteMercanciasTransporteFerroviarioCarroContenedor In Carro.Contenedor
                                Dim drTransporteFerroviarioCarroContenedorRow As DataRow = bdsTransporteFerroViarioCarro.DetailsTable.NewRow()
                                drTransporteFerroviarioCarroContenedorRow.BeginEdit()

                                ' Links the container to the enclosing car through _row_guid,
                                ' which changes on each pass of the outer loop.
                                drTransporteFerroviarioCarroContenedorRow.Item("parent_row_guid") = _row_guid
                                drTransporteFerroviarioCarroContenedorRow.Item("TipoContenedor") = Contenedor.TipoContenedor
                                ' Empty weight and net goods weight go into separate columns.
                                ' Nothing here adds them up or checks them against
                                ' ToneladasNetasCarro.
                                drTransporteFerroviarioCarroContenedorRow.Item("PesoContenedorVacio") = Contenedor.PesoContenedorVacio
                                drTransporteFerroviarioCarroContenedorRow.Item("PesoNetoMercancia") = Contenedor.PesoNetoMercancia
                                drTransporteFerroviarioCarroContenedorRow.EndEdit()
                                bdsTransporteFerroViarioCarro.DetailsTable.Rows.Add(drTransporteFerroviarioCarroContenedorRow)
                            Next
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            ' Rethrows as a plain Exception that holds only the message; the original exception
            ' type, stack trace and inner exception are not passed on. Unlike the 30 and 31
            ' versions, no method name is prefixed.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rail importer for the CartaPorte20 namespace. It has the same row layout, GUID chaining and
    ''' error handling as the CartaPorte version. The only column difference is TipoDeTrafico in
    ''' place of Concesionario on the rail header.
    ''' </summary>
    Private Sub ParseToDataTableTransporteFerroViario20(ByRef bdsTransporteFerroViario As CLS_BookDataset,
                                            ByRef bdsTransporteFerroViarioCarro As CLS_BookDataset,
                                            CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte,
                                            ComprobanteId As Decimal,
                                            id As String)
        Try
            If (CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing) Then

                Dim parent_row_guid As String = Guid.NewGuid().ToString()
                Dim drTransporteFerroviarioRow As DataRow = bdsTransporteFerroViario.HeaderTable.NewRow()

                drTransporteFerroviarioRow.BeginEdit()
                drTransporteFerroviarioRow.Item("ParentCpGuid") = id
                drTransporteFerroviarioRow.Item("row_guid") = parent_row_guid
                drTransporteFerroviarioRow.Item("ComprobanteId") = ComprobanteId
                drTransporteFerroviarioRow.Item("TipoDeServicio") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeServicio
                ' TipoDeTrafico is the column this version writes instead of Concesionario, which
                ' is not set here and keeps whatever default the header table gives it.
                drTransporteFerroviarioRow.Item("TipoDeTrafico") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeTrafico
                drTransporteFerroviarioRow.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteFerroviario.NumPolizaSeguro
                drTransporteFerroviarioRow.Item("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteFerroviario.NombreAseg
                drTransporteFerroviarioRow.EndEdit()

                bdsTransporteFerroViario.HeaderTable.Rows.Add(drTransporteFerroviarioRow)

                If (CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso IsNot Nothing) Then
                    For Each DerechosDePaso As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso In CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso
                        Dim drTransporteFerroviarioDerechosDePasoRow As DataRow = bdsTransporteFerroViario.DetailsTable.NewRow()
                        drTransporteFerroviarioDerechosDePasoRow.BeginEdit()

                        drTransporteFerroviarioDerechosDePasoRow.Item("parent_row_guid") = parent_row_guid

                        drTransporteFerroviarioDerechosDePasoRow.Item("KilometrajePagado") = DerechosDePaso.KilometrajePagado
                        drTransporteFerroviarioDerechosDePasoRow.Item("TipoDerechoDePaso") = DerechosDePaso.TipoDerechoDePaso

                        drTransporteFerroviarioDerechosDePasoRow.EndEdit()
                        bdsTransporteFerroViario.DetailsTable.Rows.Add(drTransporteFerroviarioDerechosDePasoRow)
                    Next
                End If

                ' Cars and containers are stored exactly as in the CartaPorte version; only the
                ' entity types in the For Each declarations come from CartaPorte20.
                If (CartaporteInfo.Mercancias.TransporteFerroviario.Carro IsNot Nothing) Then
                    For Each Carro As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarro In CartaporteInfo.Mercancias.TransporteFerroviario.Carro
                        Dim _row_guid As String = Guid.NewGuid().ToString()
                        Dim drTransporteFerroviarioCarroRow As DataRow = bdsTransporteFerroViarioCarro.HeaderTable.NewRow()

                        drTransporteFerroviarioCarroRow.BeginEdit()
                        drTransporteFerroviarioCarroRow.Item("ParentCpGuid") = parent_row_guid
                        drTransporteFerroviarioCarroRow.Item("row_guid") = _row_guid
                        drTransporteFerroviarioCarroRow.Item("ComprobanteId") = ComprobanteId
                        drTransporteFerroviarioCarroRow.Item("TipoCarro") = Carro.TipoCarro
                        drTransporteFerroviarioCarroRow.Item("MatriculaCarro") = Carro.MatriculaCarro
                        drTransporteFerroviarioCarroRow.Item("GuiaCarro") = Carro.GuiaCarro
                        drTransporteFerroviarioCarroRow.Item("ToneladasNetasCarro") = Carro.ToneladasNetasCarro
                        drTransporteFerroviarioCarroRow.EndEdit()

                        bdsTransporteFerroViarioCarro.HeaderTable.Rows.Add(drTransporteFerroviarioCarroRow)

                        If (Carro.Contenedor IsNot Nothing) Then
                            For Each Contenedor As CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor In Carro.Contenedor
                                Dim drTransporteFerroviarioCarroContenedorRow As DataRow = bdsTransporteFerroViarioCarro.DetailsTable.NewRow()
                                drTransporteFerroviarioCarroContenedorRow.BeginEdit()

                                drTransporteFerroviarioCarroContenedorRow.Item("parent_row_guid") = _row_guid
                                drTransporteFerroviarioCarroContenedorRow.Item("TipoContenedor") = Contenedor.TipoContenedor
                                drTransporteFerroviarioCarroContenedorRow.Item("PesoContenedorVacio") = Contenedor.PesoContenedorVacio
                                drTransporteFerroviarioCarroContenedorRow.Item("PesoNetoMercancia") = Contenedor.PesoNetoMercancia
                                drTransporteFerroviarioCarroContenedorRow.EndEdit()
                                bdsTransporteFerroViarioCarro.DetailsTable.Rows.Add(drTransporteFerroviarioCarroContenedorRow)
                            Next
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            ' Same message-only rethrow as the CartaPorte version, with no method-name prefix.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rail importer for the CartaPorte30 namespace. Its columns and linking match the CartaPorte20
    ''' version line for line; only the entity types read and the error message prefix in the Catch
    ''' differ.
    ''' </summary>
    Private Sub ParseToDataTableTransporteFerroViario30(ByRef bdsTransporteFerroViario As CLS_BookDataset,
                                            ByRef bdsTransporteFerroViarioCarro As CLS_BookDataset,
                                            CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte,
                                            ComprobanteId As Decimal,
                                            id As String)
        Try
            If (CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing) Then
                Dim parent_row_guid As String = Guid.NewGuid().ToString()
                Dim drTransporteFerroviarioRow As DataRow = bdsTransporteFerroViario.HeaderTable.NewRow()


                drTransporteFerroviarioRow.BeginEdit()
                drTransporteFerroviarioRow.Item("ParentCpGuid") = id
                drTransporteFerroviarioRow.Item("row_guid") = parent_row_guid
                drTransporteFerroviarioRow.Item("ComprobanteId") = ComprobanteId
                drTransporteFerroviarioRow.Item("TipoDeServicio") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeServicio
                drTransporteFerroviarioRow.Item("TipoDeTrafico") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeTrafico
                drTransporteFerroviarioRow.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteFerroviario.NumPolizaSeguro
                drTransporteFerroviarioRow.Item("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteFerroviario.NombreAseg
                drTransporteFerroviarioRow.EndEdit()

                bdsTransporteFerroViario.HeaderTable.Rows.Add(drTransporteFerroviarioRow)

                If (CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso IsNot Nothing) Then
                    For Each DerechosDePaso As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso In CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso
                        Dim drTransporteFerroviarioDerechosDePasoRow As DataRow = bdsTransporteFerroViario.DetailsTable.NewRow()
                        drTransporteFerroviarioDerechosDePasoRow.BeginEdit()

                        drTransporteFerroviarioDerechosDePasoRow.Item("parent_row_guid") = parent_row_guid

                        drTransporteFerroviarioDerechosDePasoRow.Item("KilometrajePagado") = DerechosDePaso.KilometrajePagado
                        drTransporteFerroviarioDerechosDePasoRow.Item("TipoDerechoDePaso") = DerechosDePaso.TipoDerechoDePaso

                        drTransporteFerroviarioDerechosDePasoRow.EndEdit()
                        bdsTransporteFerroViario.DetailsTable.Rows.Add(drTransporteFerroviarioDerechosDePasoRow)
                    Next
                End If

                If (CartaporteInfo.Mercancias.TransporteFerroviario.Carro IsNot Nothing) Then

                    For Each Carro As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarro In CartaporteInfo.Mercancias.TransporteFerroviario.Carro
                        Dim _row_guid As String = Guid.NewGuid().ToString()
                        Dim drTransporteFerroviarioCarroRow As DataRow = bdsTransporteFerroViarioCarro.HeaderTable.NewRow()

                        drTransporteFerroviarioCarroRow.BeginEdit()
                        drTransporteFerroviarioCarroRow.Item("ParentCpGuid") = parent_row_guid
                        drTransporteFerroviarioCarroRow.Item("row_guid") = _row_guid
                        drTransporteFerroviarioCarroRow.Item("ComprobanteId") = ComprobanteId
                        drTransporteFerroviarioCarroRow.Item("TipoCarro") = Carro.TipoCarro
                        drTransporteFerroviarioCarroRow.Item("MatriculaCarro") = Carro.MatriculaCarro
                        drTransporteFerroviarioCarroRow.Item("GuiaCarro") = Carro.GuiaCarro
                        drTransporteFerroviarioCarroRow.Item("ToneladasNetasCarro") = Carro.ToneladasNetasCarro
                        drTransporteFerroviarioCarroRow.EndEdit()

                        bdsTransporteFerroViarioCarro.HeaderTable.Rows.Add(drTransporteFerroviarioCarroRow)

                        If (Carro.Contenedor IsNot Nothing) Then

                            For Each Contenedor As CFDLib.Entities.Complementos.CartaPorte30.CartaPorteMercanciasTransporteFerroviarioCarroContenedor In Carro.Contenedor
                                Dim drTransporteFerroviarioCarroContenedorRow As DataRow = bdsTransporteFerroViarioCarro.DetailsTable.NewRow()
                                drTransporteFerroviarioCarroContenedorRow.BeginEdit()

                                drTransporteFerroviarioCarroContenedorRow.Item("parent_row_guid") = _row_guid
                                drTransporteFerroviarioCarroContenedorRow.Item("TipoContenedor") = Contenedor.TipoContenedor
                                drTransporteFerroviarioCarroContenedorRow.Item("PesoContenedorVacio") = Contenedor.PesoContenedorVacio
                                drTransporteFerroviarioCarroContenedorRow.Item("PesoNetoMercancia") = Contenedor.PesoNetoMercancia
                                drTransporteFerroviarioCarroContenedorRow.EndEdit()
                                bdsTransporteFerroViarioCarro.DetailsTable.Rows.Add(drTransporteFerroviarioCarroContenedorRow)
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Prefixes the method name, so a message passed up through several importers shows
            ' which one failed. The text is "ParseToDataTableTransporteFerroViario30: " followed
            ' by the original message; the type and stack trace are still dropped.
            Throw New Exception("ParseToDataTableTransporteFerroViario30: " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rail importer for the CartaPorte31 namespace. It is identical in rows, columns and linking
    ''' to the CartaPorte30 version, apart from the entity types and its own message prefix.
    ''' </summary>
    Private Sub ParseToDataTableTransporteFerroViario31(ByRef bdsTransporteFerroViario As CLS_BookDataset,
                                        ByRef bdsTransporteFerroViarioCarro As CLS_BookDataset,
                                        CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte,
                                        ComprobanteId As Decimal,
                                        id As String)
        Try
            If (CartaporteInfo.Mercancias.TransporteFerroviario IsNot Nothing) Then
                ' As in the other versions, this one GUID serves both child levels below.
                Dim parent_row_guid As String = Guid.NewGuid().ToString()
                Dim drTransporteFerroviarioRow As DataRow = bdsTransporteFerroViario.HeaderTable.NewRow()
                drTransporteFerroviarioRow.BeginEdit()
                drTransporteFerroviarioRow.Item("ParentCpGuid") = id
                drTransporteFerroviarioRow.Item("row_guid") = parent_row_guid
                drTransporteFerroviarioRow.Item("ComprobanteId") = ComprobanteId
                drTransporteFerroviarioRow.Item("TipoDeServicio") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeServicio
                drTransporteFerroviarioRow.Item("TipoDeTrafico") = CartaporteInfo.Mercancias.TransporteFerroviario.TipoDeTrafico
                drTransporteFerroviarioRow.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteFerroviario.NumPolizaSeguro
                drTransporteFerroviarioRow.Item("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteFerroviario.NombreAseg
                drTransporteFerroviarioRow.EndEdit()
                bdsTransporteFerroViario.HeaderTable.Rows.Add(drTransporteFerroviarioRow)
                If (CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso IsNot Nothing) Then
                    For Each DerechosDePaso As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso In CartaporteInfo.Mercancias.TransporteFerroviario.DerechosDePaso
                        Dim drTransporteFerroviarioDerechosDePasoRow As DataRow = bdsTransporteFerroViario.DetailsTable.NewRow()
                        drTransporteFerroviarioDerechosDePasoRow.BeginEdit()
                        drTransporteFerroviarioDerechosDePasoRow.Item("parent_row_guid") = parent_row_guid
                        drTransporteFerroviarioDerechosDePasoRow.Item("KilometrajePagado") = DerechosDePaso.KilometrajePagado
                        drTransporteFerroviarioDerechosDePasoRow.Item("TipoDerechoDePaso") = DerechosDePaso.TipoDerechoDePaso
                        drTransporteFerroviarioDerechosDePasoRow.EndEdit()
                        bdsTransporteFerroViario.DetailsTable.Rows.Add(drTransporteFerroviarioDerechosDePasoRow)
                    Next
                End If
                If (CartaporteInfo.Mercancias.TransporteFerroviario.Carro IsNot Nothing) Then
                    For Each Carro As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarro In CartaporteInfo.Mercancias.TransporteFerroviario.Carro
                        Dim _row_guid As String = Guid.NewGuid().ToString()
                        Dim drTransporteFerroviarioCarroRow As DataRow = bdsTransporteFerroViarioCarro.HeaderTable.NewRow()
                        drTransporteFerroviarioCarroRow.BeginEdit()
                        ' Again this is the rail header's GUID, not id, so car rows from this
                        ' version join the same way as those from the older ones.
                        drTransporteFerroviarioCarroRow.Item("ParentCpGuid") = parent_row_guid
                        drTransporteFerroviarioCarroRow.Item("row_guid") = _row_guid
                        drTransporteFerroviarioCarroRow.Item("ComprobanteId") = ComprobanteId
                        drTransporteFerroviarioCarroRow.Item("TipoCarro") = Carro.TipoCarro
                        drTransporteFerroviarioCarroRow.Item("MatriculaCarro") = Carro.MatriculaCarro
                        drTransporteFerroviarioCarroRow.Item("GuiaCarro") = Carro.GuiaCarro
                        drTransporteFerroviarioCarroRow.Item("ToneladasNetasCarro") = Carro.ToneladasNetasCarro
                        drTransporteFerroviarioCarroRow.EndEdit()
                        bdsTransporteFerroViarioCarro.HeaderTable.Rows.Add(drTransporteFerroviarioCarroRow)
                        If (Carro.Contenedor IsNot Nothing) Then
                            For Each Contenedor As CFDLib.Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarroContenedor In Carro.Contenedor
                                Dim drTransporteFerroviarioCarroContenedorRow As DataRow = bdsTransporteFerroViarioCarro.DetailsTable.NewRow()
                                drTransporteFerroviarioCarroContenedorRow.BeginEdit()
                                drTransporteFerroviarioCarroContenedorRow.Item("parent_row_guid") = _row_guid
                                drTransporteFerroviarioCarroContenedorRow.Item("TipoContenedor") = Contenedor.TipoContenedor
                                drTransporteFerroviarioCarroContenedorRow.Item("PesoContenedorVacio") = Contenedor.PesoContenedorVacio
                                drTransporteFerroviarioCarroContenedorRow.Item("PesoNetoMercancia") = Contenedor.PesoNetoMercancia
                                drTransporteFerroviarioCarroContenedorRow.EndEdit()
                                bdsTransporteFerroViarioCarro.DetailsTable.Rows.Add(drTransporteFerroviarioCarroContenedorRow)
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' The message is prefixed with this method's name; nothing else from the caught
            ' exception is kept.
            Throw New Exception("ParseToDataTableTransporteFerroViario31: " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Air importer for the CartaPorte namespace. It writes at most one row into
    ''' bdsTransporteAereo.HeaderTable and no details rows. Unlike the rail header, it sets no
    ''' row_guid, so nothing can hang below this row; it is tied to the caller's record only through
    ''' ParentCpGuid and ComprobanteId.
    ''' </summary>
    Private Sub ParseToDataTableTransporteAereo(ByRef bdsTransporteAereo As CLS_BookDataset,
                                                      CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte,
                                                      ComprobanteId As Decimal,
                                                      id As String)
        Try
            ' A Nothing air section means no row. Mercancias itself must not be Nothing, or the
            ' access throws into the Catch.
            If (CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing) Then

                Dim drTransporteAereo As DataRow = bdsTransporteAereo.HeaderTable.NewRow()

                drTransporteAereo.BeginEdit()
                drTransporteAereo.Item("ParentCpGuid") = id
                drTransporteAereo.Item("ComprobanteId") = ComprobanteId
                ' Several columns are fed from properties with different names, such as PermSCT
                ' into PermisoSCT, ResidenciaFiscalTranspor into ResidenciaFiscalTransportista and
                ' NombreAseg into NombreAseguradora. A rename on either side must be mirrored
                ' here.
                drTransporteAereo.Item("PermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.PermSCT
                ' Only this version fills RFCTransportista, ResidenciaFiscalTransportista,
                ' NombreTransportista and NumRegIdTribTransportista; the 20, 30 and 31 versions
                ' leave those four columns unset. It writes 18 columns in all, against 14 in the
                ' others.
                drTransporteAereo.Item("RFCTransportista") = CartaporteInfo.Mercancias.TransporteAereo.RFCTransportista
                drTransporteAereo.Item("CodigoTransportista") = CartaporteInfo.Mercancias.TransporteAereo.CodigoTransportista
                drTransporteAereo.Item("ResidenciaFiscalTransportista") = CartaporteInfo.Mercancias.TransporteAereo.ResidenciaFiscalTranspor
                drTransporteAereo.Item("RFCEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.RFCEmbarcador
                drTransporteAereo.Item("ResidenciaFiscalEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc
                drTransporteAereo.Item("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.NumPermisoSCT
                drTransporteAereo.Item("MatriculaAeronave") = CartaporteInfo.Mercancias.TransporteAereo.MatriculaAeronave
                drTransporteAereo.Item("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteAereo.NombreAseg
                drTransporteAereo.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteAereo.NumPolizaSeguro
                drTransporteAereo.Item("NumeroGuia") = CartaporteInfo.Mercancias.TransporteAereo.NumeroGuia
                drTransporteAereo.Item("LugarContrato") = CartaporteInfo.Mercancias.TransporteAereo.LugarContrato
                drTransporteAereo.Item("NombreTransportista") = CartaporteInfo.Mercancias.TransporteAereo.NombreTransportista
                drTransporteAereo.Item("NumRegIdTribTransportista") = CartaporteInfo.Mercancias.TransporteAereo.NumRegIdTribTranspor
                drTransporteAereo.Item("NombreEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NombreEmbarcador
                drTransporteAereo.Item("NumRegIdTribEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NumRegIdTribEmbarc
                drTransporteAereo.EndEdit()

                ' The row is added only after every column is set, so a failure while reading a
                ' property leaves no partial air row behind.
                bdsTransporteAereo.HeaderTable.Rows.Add(drTransporteAereo)

            End If

        Catch ex As Exception
            ' Message-only rethrow, the same as in the other unprefixed methods.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Air importer for the CartaPorte20 namespace. It writes 14 columns, matching the CartaPorte
    ''' version except that RFCTransportista, ResidenciaFiscalTransportista, NombreTransportista and
    ''' NumRegIdTribTransportista are not set.
    ''' </summary>
    Private Sub ParseToDataTableTransporteAereo20(ByRef bdsTransporteAereo As CLS_BookDataset,
                                                      CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte,
                                                      ComprobanteId As Decimal,
                                                      id As String)
        Try
            If (CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing) Then

                Dim drTransporteAereo As DataRow = bdsTransporteAereo.HeaderTable.NewRow()

                drTransporteAereo.BeginEdit()
                ' The columns are written in a different order than in the CartaPorte version,
                ' which has no effect because each value is addressed by column name.
                drTransporteAereo.Item("ParentCpGuid") = id
                drTransporteAereo.Item("ComprobanteId") = ComprobanteId
                drTransporteAereo.Item("PermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.PermSCT
                drTransporteAereo.Item("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.NumPermisoSCT
                drTransporteAereo.Item("MatriculaAeronave") = CartaporteInfo.Mercancias.TransporteAereo.MatriculaAeronave
                drTransporteAereo.Item("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteAereo.NombreAseg
                drTransporteAereo.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteAereo.NumPolizaSeguro
                drTransporteAereo.Item("NumeroGuia") = CartaporteInfo.Mercancias.TransporteAereo.NumeroGuia
                drTransporteAereo.Item("LugarContrato") = CartaporteInfo.Mercancias.TransporteAereo.LugarContrato
                drTransporteAereo.Item("CodigoTransportista") = CartaporteInfo.Mercancias.TransporteAereo.CodigoTransportista
                drTransporteAereo.Item("RFCEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.RFCEmbarcador
                drTransporteAereo.Item("NumRegIdTribEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NumRegIdTribEmbarc
                drTransporteAereo.Item("ResidenciaFiscalEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc
                drTransporteAereo.Item("NombreEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NombreEmbarcador
                drTransporteAereo.EndEdit()

                bdsTransporteAereo.HeaderTable.Rows.Add(drTransporteAereo)

            End If

        Catch ex As Exception
            ' Same unprefixed, message-only rethrow as the CartaPorte air version.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Air importer for the CartaPorte30 namespace. It writes the same 14 columns as the
    ''' CartaPorte20 version, reads them from CartaPorte30 entities and prefixes the method name on
    ''' errors.
    ''' </summary>
    Private Sub ParseToDataTableTransporteAereo30(ByRef bdsTransporteAereo As CLS_BookDataset,
                                                      CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte,
                                                      ComprobanteId As Decimal,
                                                      id As String)
        Try
            If (CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing) Then

                Dim drTransporteAereo As DataRow = bdsTransporteAereo.HeaderTable.NewRow()

                drTransporteAereo.BeginEdit()
                drTransporteAereo.Item("ParentCpGuid") = id
                drTransporteAereo.Item("ComprobanteId") = ComprobanteId
                drTransporteAereo.Item("PermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.PermSCT
                drTransporteAereo.Item("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.NumPermisoSCT
                drTransporteAereo.Item("MatriculaAeronave") = CartaporteInfo.Mercancias.TransporteAereo.MatriculaAeronave
                drTransporteAereo.Item("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteAereo.NombreAseg
                drTransporteAereo.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteAereo.NumPolizaSeguro
                drTransporteAereo.Item("NumeroGuia") = CartaporteInfo.Mercancias.TransporteAereo.NumeroGuia
                drTransporteAereo.Item("LugarContrato") = CartaporteInfo.Mercancias.TransporteAereo.LugarContrato
                drTransporteAereo.Item("CodigoTransportista") = CartaporteInfo.Mercancias.TransporteAereo.CodigoTransportista
                drTransporteAereo.Item("RFCEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.RFCEmbarcador
                drTransporteAereo.Item("NumRegIdTribEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NumRegIdTribEmbarc
                drTransporteAereo.Item("ResidenciaFiscalEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc
                drTransporteAereo.Item("NombreEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NombreEmbarcador
                drTransporteAereo.EndEdit()

                bdsTransporteAereo.HeaderTable.Rows.Add(drTransporteAereo)

            End If

        Catch ex As Exception
            ' Prefixed message, as in the rail 30 method; callers that match on the text see this
            ' method's name first.
            Throw New Exception("ParseToDataTableTransporteAereo30: " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Air importer for the CartaPorte31 namespace, matching the CartaPorte30 version column for
    ''' column.
    ''' </summary>
    Private Sub ParseToDataTableTransporteAereo31(ByRef bdsTransporteAereo As CLS_BookDataset,
                                                      CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte,
                                                      ComprobanteId As Decimal,
                                                      id As String)
        Try
            If (CartaporteInfo.Mercancias.TransporteAereo IsNot Nothing) Then
                Dim drTransporteAereo As DataRow = bdsTransporteAereo.HeaderTable.NewRow()
                drTransporteAereo.BeginEdit()
                drTransporteAereo.Item("ParentCpGuid") = id
                drTransporteAereo.Item("ComprobanteId") = ComprobanteId
                drTransporteAereo.Item("PermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.PermSCT
                drTransporteAereo.Item("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteAereo.NumPermisoSCT
                drTransporteAereo.Item("MatriculaAeronave") = CartaporteInfo.Mercancias.TransporteAereo.MatriculaAeronave
                drTransporteAereo.Item("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteAereo.NombreAseg
                drTransporteAereo.Item("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteAereo.NumPolizaSeguro
                drTransporteAereo.Item("NumeroGuia") = CartaporteInfo.Mercancias.TransporteAereo.NumeroGuia
                drTransporteAereo.Item("LugarContrato") = CartaporteInfo.Mercancias.TransporteAereo.LugarContrato
                drTransporteAereo.Item("CodigoTransportista") = CartaporteInfo.Mercancias.TransporteAereo.CodigoTransportista
                drTransporteAereo.Item("RFCEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.RFCEmbarcador
                drTransporteAereo.Item("NumRegIdTribEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NumRegIdTribEmbarc
                drTransporteAereo.Item("ResidenciaFiscalEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc
                drTransporteAereo.Item("NombreEmbarcador") = CartaporteInfo.Mercancias.TransporteAereo.NombreEmbarcador
                drTransporteAereo.EndEdit()
                ' As in every air method, one call adds at most one row. Calling it twice for the
                ' same document yields two rows with the same ParentCpGuid and ComprobanteId.
                bdsTransporteAereo.HeaderTable.Rows.Add(drTransporteAereo)
            End If
        Catch ex As Exception
            ' Same prefixed rethrow pattern as the rail 31 method.
            Throw New Exception("ParseToDataTableTransporteAereo31: " + ex.Message)
        End Try
    End Sub

End Class
