' Copies parsed carta porte complement data into in-memory header and detail tables: one routine
' maps the version 3.1 goods list, and four routines map the maritime transport node of the models
' in the CartaPorte, CartaPorte20, CartaPorte30 and CartaPorte31 namespaces. Each routine creates
' a header row per parent node and stamps it with a fresh GUID in row_guid, plus the caller's id
' in ParentCpGuid and the ComprobanteId. It then adds child rows whose parent_row_guid repeats
' that GUID, which is the only link between header and detail rows. Side datasets (customs
' documents, identification guides, trailers) get a header row holding only that same GUID,
' followed by their detail rows. Rows are appended to the datasets the caller supplies, so
' repeated calls accumulate rows in the same tables, and any failure is rethrown as a plain
' Exception carrying only the original message.
Partial Public Class CLS_ImportacionCartaPorte_BAL


    ''' <summary>
    ''' Walks each Mercancia of a version 3.1 complement and writes one header row per item to
    ''' bdsMercancia. Detail rows go to bdsMercancia, bdsDocumentacionAduanera and
    ''' bdsGuiasIdentificacion, each tied to its item by a per-item GUID. Nothing is returned; the
    ''' caller reads the results from the three datasets, which are never reassigned here despite
    ''' being passed ByRef.
    ''' </summary>
    Private Sub ParseToDataTableMercancias31(ByRef bdsMercancia As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                        ByRef bdsDocumentacionAduanera As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                        ByRef bdsGuiasIdentificacion As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                        CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte,
                                       ComprobanteId As Decimal, id As String)
        ' The Try covers the whole walk and nothing is removed on failure. An error on the third
        ' item leaves the rows of the first two items in place, along with whatever part of the
        ' third was already added.
        Try

            ' Only the Mercancia list is null-checked, and Mercancias itself is dereferenced
            ' without a check, so the caller must supply a complement whose Mercancias node exists
            ' or the error comes back through the Catch. A null list and an empty list both write
            ' no rows at all.
            If CartaporteInfo.Mercancias.Mercancia IsNot Nothing Then
                ' Items are processed in document order, so header rows land in bdsMercancia in
                ' the same order as the goods appear in the complement.
                For Each Mercancia In CartaporteInfo.Mercancias.Mercancia
                    ' The GUID is created per item, not per call. It becomes this header's
                    ' row_guid and the parent_row_guid of every CantidadTransporta,
                    ' DocumentacionAduanera and GuiasIdentificacion row below, so all of those
                    ' must be written inside this same iteration to share it.
                    Dim guid = System.Guid.NewGuid.ToString()
                    ' NewRow only builds a row with the table's schema and column defaults; the
                    ' row is not part of HeaderTable until Rows.Add further down.
                    Dim NewMercanciaRow = bdsMercancia.HeaderTable.NewRow()
                    NewMercanciaRow.BeginEdit()

                    ' ParentCpGuid ties the goods row to the carta porte record the caller
                    ' identifies by id. The goods and maritime header rows in this file carry it,
                    ' but the side-dataset headers do not.
                    NewMercanciaRow("ParentCpGuid") = id
                    NewMercanciaRow("row_guid") = guid
                    NewMercanciaRow("ComprobanteId") = ComprobanteId
                    ' From here on, entity properties are copied without any check; only
                    ' FechaCaducidad and the DetalleMercancia group below are filtered before
                    ' writing.
                    NewMercanciaRow("BienesTransportados") = Mercancia.BienesTransp
                    NewMercanciaRow("ClaveSTCC") = Mercancia.ClaveSTCC
                    NewMercanciaRow("Descripcion") = Mercancia.Descripcion
                    NewMercanciaRow("Cantidad") = Mercancia.Cantidad
                    NewMercanciaRow("ClaveUnidad") = Mercancia.ClaveUnidad
                    NewMercanciaRow("Unidad") = Mercancia.Unidad
                    NewMercanciaRow("Dimensiones") = Mercancia.Dimensiones
                    NewMercanciaRow("MaterialPeligroso") = Mercancia.MaterialPeligroso
                    NewMercanciaRow("CveMaterialPeligroso") = Mercancia.CveMaterialPeligroso
                    NewMercanciaRow("Embalaje") = Mercancia.Embalaje
                    NewMercanciaRow("DescripcionEmbalaje") = Mercancia.DescripEmbalaje
                    NewMercanciaRow("PesoEnKg") = Mercancia.PesoEnKg
                    NewMercanciaRow("ValorMercancia") = Mercancia.ValorMercancia
                    NewMercanciaRow("Moneda") = Mercancia.Moneda
                    NewMercanciaRow("FraccionArancelaria") = Mercancia.FraccionArancelaria
                    NewMercanciaRow("UUIDComercioExterior") = Mercancia.UUIDComercioExt
                    NewMercanciaRow("SectorCOFEPRIS") = Mercancia.SectorCOFEPRIS
                    NewMercanciaRow("NombreIngredienteActivo") = Mercancia.NombreIngredienteActivo
                    NewMercanciaRow("NomQuimico") = Mercancia.NomQuimico
                    NewMercanciaRow("DenominacionGenericaProd") = Mercancia.DenominacionGenericaProd
                    NewMercanciaRow("DenominacionDistintivaProd") = Mercancia.DenominacionDistintivaProd
                    NewMercanciaRow("Fabricante") = Mercancia.Fabricante
                    ' A blank or whitespace-only FechaCaducidad is skipped instead of written, so
                    ' the column keeps the value NewRow gave it. Any other text is written as
                    ' received, and a value the column's type cannot accept makes the whole call
                    ' fail through the Catch.
                    If Not String.IsNullOrWhiteSpace(Mercancia.FechaCaducidad) Then
                        NewMercanciaRow("FechaCaducidad") = Mercancia.FechaCaducidad
                    End If

                    NewMercanciaRow("LoteMedicamento") = Mercancia.LoteMedicamento
                    NewMercanciaRow("FormaFarmaceutica") = Mercancia.FormaFarmaceutica
                    NewMercanciaRow("CondicionesEspTransp") = Mercancia.CondicionesEspTransp
                    NewMercanciaRow("RegistroSanitarioFolioAutorizacion") = Mercancia.RegistroSanitarioFolioAutorizacion
                    NewMercanciaRow("PermisoImportacion") = Mercancia.PermisoImportacion
                    NewMercanciaRow("FolioImpoVUCEM") = Mercancia.FolioImpoVUCEM
                    NewMercanciaRow("NumCAS") = Mercancia.NumCAS
                    NewMercanciaRow("RazonSocialEmpImp") = Mercancia.RazonSocialEmpImp
                    NewMercanciaRow("NumRegSanPlagCOFEPRIS") = Mercancia.NumRegSanPlagCOFEPRIS
                    NewMercanciaRow("DatosFabricante") = Mercancia.DatosFabricante
                    NewMercanciaRow("DatosFormulador") = Mercancia.DatosFormulador
                    NewMercanciaRow("DatosMaquilador") = Mercancia.DatosMaquilador
                    NewMercanciaRow("UsoAutorizado") = Mercancia.UsoAutorizado
                    NewMercanciaRow("TipoMateria") = Mercancia.TipoMateria
                    NewMercanciaRow("DescripcionMateria") = Mercancia.DescripcionMateria
                    ' Weight detail is optional per item. When DetalleMercancia is absent, the
                    ' five Det columns keep their NewRow defaults rather than being cleared or
                    ' set.
                    If Mercancia.DetalleMercancia IsNot Nothing Then
                        NewMercanciaRow("DetUnidadPeso") = Mercancia.DetalleMercancia.UnidadPesoMerc
                        NewMercanciaRow("DetPesoBruto") = Mercancia.DetalleMercancia.PesoBruto
                        NewMercanciaRow("DetPesoNeto") = Mercancia.DetalleMercancia.PesoNeto
                        NewMercanciaRow("DetPesoTara") = Mercancia.DetalleMercancia.PesoTara
                        NewMercanciaRow("DetNumPiezas") = Mercancia.DetalleMercancia.NumPiezas
                    End If
                    NewMercanciaRow.EndEdit()
                    ' Once added, this header stays in HeaderTable even if a child row below
                    ' fails, because the children are written only after this point.
                    bdsMercancia.HeaderTable.Rows.Add(NewMercanciaRow)


                    ' CantidadTransporta entries go into the DetailsTable of the same goods
                    ' dataset, one row per entry, each naming this item's GUID as its parent.
                    If Not Mercancia.CantidadTransporta Is Nothing Then
                        For Each Transporta In Mercancia.CantidadTransporta
                            Dim NewTransporta = bdsMercancia.DetailsTable.NewRow()
                            NewTransporta.BeginEdit()
                            NewTransporta("parent_row_guid") = guid
                            ' Replace removes every occurrence of the text, not just a leading
                            ' one: an IDOrigen of "OR000123" becomes "000123", and "OR12OR" would
                            ' become "12". A null IDOrigen throws here and ends the call through
                            ' the Catch.
                            NewTransporta("IDOrigen") = Transporta.IDOrigen.Replace("OR", "")
                            ' The destination gets the same stripping, removing every "DE":
                            ' "DE000045" is stored as "000045".
                            NewTransporta("IDDestino") = Transporta.IDDestino.Replace("DE", "")
                            ' The entity property is CvesTransporte while the column is
                            ' CveTransporte, so searching for one name will not find the other
                            ' side of the mapping.
                            NewTransporta("CveTransporte") = Transporta.CvesTransporte
                            NewTransporta("CantidadTransporta") = Transporta.Cantidad

                            NewTransporta.EndEdit()
                            bdsMercancia.DetailsTable.Rows.Add(NewTransporta)

                        Next
                    End If

                    ' When the item has a DocumentacionAduanera list, one header row holding only
                    ' row_guid goes into the customs dataset, followed by one detail row per
                    ' document. A non-null but empty list still produces that header with no
                    ' details.
                    If Not Mercancia.DocumentacionAduanera Is Nothing Then
                        ' Only row_guid is set on this header, and its other columns keep their
                        ' NewRow defaults. There is no ParentCpGuid or ComprobanteId here, so the
                        ' link back to the carta porte runs through the goods row that shares this
                        ' GUID.
                        Dim NewDocAduanera = bdsDocumentacionAduanera.HeaderTable.NewRow()
                        NewDocAduanera("row_guid") = guid
                        bdsDocumentacionAduanera.HeaderTable.Rows.Add(NewDocAduanera)

                        ' The header above is added once per item, however many documents follow.
                        For Each DocAduanera In Mercancia.DocumentacionAduanera
                            Dim newDocAdu = bdsDocumentacionAduanera.DetailsTable.NewRow()
                            newDocAdu.BeginEdit()
                            newDocAdu("parent_row_guid") = guid
                            newDocAdu("TipoDocumento") = DocAduanera.TipoDocumento
                            newDocAdu("NumPedimento") = DocAduanera.NumPedimento
                            newDocAdu("IdentDocAduanero") = DocAduanera.IdentDocAduanero
                            newDocAdu("RFCImpo") = DocAduanera.RFCImpo

                            newDocAdu.EndEdit()
                            bdsDocumentacionAduanera.DetailsTable.Rows.Add(newDocAdu)
                        Next
                    End If

                    ' This block uses the same header-plus-details layout as the customs block and
                    ' is keyed by the same item GUID, so one goods item can have a header in each
                    ' side dataset, all sharing one row_guid.
                    If Not Mercancia.GuiasIdentificacion Is Nothing Then
                        Dim NewGuiaIdentificacion = bdsGuiasIdentificacion.HeaderTable.NewRow()
                        NewGuiaIdentificacion("row_guid") = guid
                        bdsGuiasIdentificacion.HeaderTable.Rows.Add(NewGuiaIdentificacion)

                        For Each Guia In Mercancia.GuiasIdentificacion
                            Dim NewGuiaIdent = bdsGuiasIdentificacion.DetailsTable.NewRow()
                            NewGuiaIdent.BeginEdit()
                            NewGuiaIdent("parent_row_guid") = guid
                            NewGuiaIdent("NumeroGuiaIdentificacion") = Guia.NumeroGuiaIdentificacion
                            ' The entity's DescripGuiaIdentificacion and PesoGuiaIdentificacion
                            ' land in the shorter column names Descripcion and Peso.
                            NewGuiaIdent("Descripcion") = Guia.DescripGuiaIdentificacion
                            NewGuiaIdent("Peso") = Guia.PesoGuiaIdentificacion
                            NewGuiaIdent.EndEdit()
                            bdsGuiasIdentificacion.DetailsTable.Rows.Add(NewGuiaIdent)
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            ' The failure is wrapped in a new Exception built from the message alone. Callers see
            ' the text but not the original exception type, inner exception or stack trace, so
            ' catching a specific exception type from this routine will not match.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the maritime node of the CartaPorte namespace model. Because TransporteMaritimo is a
    ''' single node, each call writes at most one header row, plus one detail row per container in
    ''' the same dataset. Nothing is written when the node is absent.
    ''' </summary>
    Private Sub ParseToDataTableTransporteMaritimo(ByRef bdsTransporteMaritimo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                        CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte,
                                       ComprobanteId As Decimal, id As String)
        Try

            ' As in the goods routine, Mercancias is assumed present; only TransporteMaritimo is
            ' checked.
            If CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then

                ' One GUID covers the whole maritime node: it is the header's row_guid and the
                ' parent_row_guid of each container row.
                Dim guid = System.Guid.NewGuid.ToString()
                Dim NewmaritimoRow = bdsTransporteMaritimo.HeaderTable.NewRow()
                NewmaritimoRow.BeginEdit()
                NewmaritimoRow("ParentCpGuid") = id
                NewmaritimoRow("row_guid") = guid

                NewmaritimoRow("ComprobanteId") = ComprobanteId
                ' Several column names differ from the entity names, such as PermSCT to
                ' PermisoSCT, NacionalidadEmbarc to NacionalidadEmbarcacion, NumConocEmbarc to
                ' NumConocimientoEmbarque and UnidadesDeArqBruto to UnidadesArqueoBruto. A search
                ' by either name alone misses the pair.
                NewmaritimoRow("PermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.PermSCT
                NewmaritimoRow("TipoEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoEmbarcacion
                NewmaritimoRow("NacionalidadEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NacionalidadEmbarc
                NewmaritimoRow("TipoCarga") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoCarga
                NewmaritimoRow("NumAutorizacionNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NumAutorizacionNaviero
                NewmaritimoRow("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPermisoSCT
                NewmaritimoRow("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAseg
                NewmaritimoRow("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPolizaSeguro
                NewmaritimoRow("Matricula") = CartaporteInfo.Mercancias.TransporteMaritimo.Matricula
                NewmaritimoRow("NumeroOMI") = CartaporteInfo.Mercancias.TransporteMaritimo.NumeroOMI
                NewmaritimoRow("NombreEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreEmbarc
                ' NumeroCertificadoITC is written in this mapping and the 2.0 mapping, but not in
                ' the 3.0 and 3.1 mappings below.
                NewmaritimoRow("NumeroCertificadoITC") = CartaporteInfo.Mercancias.TransporteMaritimo.NumCertITC
                NewmaritimoRow("LineaNaviera") = CartaporteInfo.Mercancias.TransporteMaritimo.LineaNaviera
                NewmaritimoRow("NombreAgenteNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAgenteNaviero
                NewmaritimoRow("NumViaje") = CartaporteInfo.Mercancias.TransporteMaritimo.NumViaje
                NewmaritimoRow("NumConocimientoEmbarque") = CartaporteInfo.Mercancias.TransporteMaritimo.NumConocEmbarc
                NewmaritimoRow("AnioEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.AnioEmbarcacion
                NewmaritimoRow("UnidadesArqueoBruto") = CartaporteInfo.Mercancias.TransporteMaritimo.UnidadesDeArqBruto
                NewmaritimoRow("Eslora") = CartaporteInfo.Mercancias.TransporteMaritimo.Eslora
                NewmaritimoRow("Manga") = CartaporteInfo.Mercancias.TransporteMaritimo.Manga
                NewmaritimoRow("Calado") = CartaporteInfo.Mercancias.TransporteMaritimo.Calado

                NewmaritimoRow.EndEdit()
                ' The header is added before the containers, so a failure while writing a
                ' container still leaves this header in the table.
                bdsTransporteMaritimo.HeaderTable.Rows.Add(NewmaritimoRow)


                ' Containers share the DetailsTable of the same dataset. An empty, non-null
                ' Contenedor list leaves the header with no details.
                If Not CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor Is Nothing Then
                    For Each contenedor In CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor
                        Dim newcontenedor = bdsTransporteMaritimo.DetailsTable.NewRow()
                        newcontenedor.BeginEdit()
                        newcontenedor("parent_row_guid") = guid
                        newcontenedor("TipoContenedor") = contenedor.TipoContenedor
                        newcontenedor("MatriculaContenedor") = contenedor.MatriculaContenedor
                        newcontenedor("NumPrecinto") = contenedor.NumPrecinto


                        newcontenedor.EndEdit()
                        bdsTransporteMaritimo.DetailsTable.Rows.Add(newcontenedor)
                    Next
                End If

            End If
        Catch ex As Exception
            ' This is the same message-only rethrow used by the goods routine.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same column mapping as the previous routine but reads the CartaPorte20 entity
    ''' types. The two bodies are separate because their input types differ, so a column added to
    ''' one has to be added to the other by hand.
    ''' </summary>
    Private Sub ParseToDataTableTransporteMaritimo20(ByRef bdsTransporteMaritimo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                          CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte,
                                         ComprobanteId As Decimal, id As String)
        Try

            If CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then

                ' This GUID links the header to its container rows, exactly as in the previous
                ' routine.
                Dim guid = System.Guid.NewGuid.ToString()
                Dim NewmaritimoRow = bdsTransporteMaritimo.HeaderTable.NewRow()
                NewmaritimoRow.BeginEdit()
                NewmaritimoRow("ParentCpGuid") = id
                NewmaritimoRow("row_guid") = guid

                NewmaritimoRow("ComprobanteId") = ComprobanteId
                NewmaritimoRow("PermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.PermSCT
                NewmaritimoRow("TipoEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoEmbarcacion
                NewmaritimoRow("NacionalidadEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NacionalidadEmbarc
                NewmaritimoRow("TipoCarga") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoCarga
                NewmaritimoRow("NumAutorizacionNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NumAutorizacionNaviero
                NewmaritimoRow("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPermisoSCT
                NewmaritimoRow("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAseg
                NewmaritimoRow("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPolizaSeguro
                NewmaritimoRow("Matricula") = CartaporteInfo.Mercancias.TransporteMaritimo.Matricula
                NewmaritimoRow("NumeroOMI") = CartaporteInfo.Mercancias.TransporteMaritimo.NumeroOMI
                NewmaritimoRow("NombreEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreEmbarc
                NewmaritimoRow("NumeroCertificadoITC") = CartaporteInfo.Mercancias.TransporteMaritimo.NumCertITC
                NewmaritimoRow("LineaNaviera") = CartaporteInfo.Mercancias.TransporteMaritimo.LineaNaviera
                NewmaritimoRow("NombreAgenteNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAgenteNaviero
                NewmaritimoRow("NumViaje") = CartaporteInfo.Mercancias.TransporteMaritimo.NumViaje
                NewmaritimoRow("NumConocimientoEmbarque") = CartaporteInfo.Mercancias.TransporteMaritimo.NumConocEmbarc
                NewmaritimoRow("AnioEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.AnioEmbarcacion
                NewmaritimoRow("UnidadesArqueoBruto") = CartaporteInfo.Mercancias.TransporteMaritimo.UnidadesDeArqBruto
                NewmaritimoRow("Eslora") = CartaporteInfo.Mercancias.TransporteMaritimo.Eslora
                NewmaritimoRow("Manga") = CartaporteInfo.Mercancias.TransporteMaritimo.Manga
                NewmaritimoRow("Calado") = CartaporteInfo.Mercancias.TransporteMaritimo.Calado

                NewmaritimoRow.EndEdit()
                ' As before, the header enters the table ahead of its containers and stays there
                ' if a container fails.
                bdsTransporteMaritimo.HeaderTable.Rows.Add(NewmaritimoRow)


                If Not CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor Is Nothing Then
                    For Each contenedor In CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor
                        Dim newcontenedor = bdsTransporteMaritimo.DetailsTable.NewRow()
                        newcontenedor.BeginEdit()
                        newcontenedor("parent_row_guid") = guid
                        newcontenedor("TipoContenedor") = contenedor.TipoContenedor
                        newcontenedor("MatriculaContenedor") = contenedor.MatriculaContenedor
                        newcontenedor("NumPrecinto") = contenedor.NumPrecinto


                        newcontenedor.EndEdit()
                        bdsTransporteMaritimo.DetailsTable.Rows.Add(newcontenedor)
                    Next
                End If

            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Version 3.0 mapping. The header gains Puntal and PermisoTempNavegacion and drops
    ''' NumeroCertificadoITC, container rows gain three columns, and a trailer block is written to
    ''' bdsRemolqueCCP30 under the same GUID.
    ''' </summary>
    Private Sub ParseToDataTableTransporteMaritimo30(ByRef bdsTransporteMaritimo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                          ByRef bdsRemolqueCCP30 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                          CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte,
                                         ComprobanteId As Decimal, id As String)
        Try

            If CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then

                ' This GUID is shared by the maritime header, each container row, and the trailer
                ' header and detail rows; that shared value is what groups them as one node.
                Dim guid = System.Guid.NewGuid.ToString()
                Dim NewmaritimoRow = bdsTransporteMaritimo.HeaderTable.NewRow()
                NewmaritimoRow.BeginEdit()
                NewmaritimoRow("ParentCpGuid") = id
                NewmaritimoRow("row_guid") = guid

                NewmaritimoRow("ComprobanteId") = ComprobanteId
                NewmaritimoRow("PermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.PermSCT
                NewmaritimoRow("TipoEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoEmbarcacion
                NewmaritimoRow("NacionalidadEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NacionalidadEmbarc
                NewmaritimoRow("TipoCarga") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoCarga
                NewmaritimoRow("NumAutorizacionNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NumAutorizacionNaviero
                NewmaritimoRow("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPermisoSCT
                NewmaritimoRow("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAseg
                NewmaritimoRow("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPolizaSeguro
                NewmaritimoRow("Matricula") = CartaporteInfo.Mercancias.TransporteMaritimo.Matricula
                NewmaritimoRow("NumeroOMI") = CartaporteInfo.Mercancias.TransporteMaritimo.NumeroOMI
                NewmaritimoRow("NombreEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreEmbarc
                NewmaritimoRow("LineaNaviera") = CartaporteInfo.Mercancias.TransporteMaritimo.LineaNaviera
                NewmaritimoRow("NombreAgenteNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAgenteNaviero
                NewmaritimoRow("NumViaje") = CartaporteInfo.Mercancias.TransporteMaritimo.NumViaje
                NewmaritimoRow("NumConocimientoEmbarque") = CartaporteInfo.Mercancias.TransporteMaritimo.NumConocEmbarc
                NewmaritimoRow("AnioEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.AnioEmbarcacion
                NewmaritimoRow("UnidadesArqueoBruto") = CartaporteInfo.Mercancias.TransporteMaritimo.UnidadesDeArqBruto
                NewmaritimoRow("Eslora") = CartaporteInfo.Mercancias.TransporteMaritimo.Eslora
                NewmaritimoRow("Manga") = CartaporteInfo.Mercancias.TransporteMaritimo.Manga
                NewmaritimoRow("Calado") = CartaporteInfo.Mercancias.TransporteMaritimo.Calado
                ' Puntal and PermisoTempNavegacion appear only in the 3.0 and 3.1 mappings, so the
                ' datasets used with the earlier mappings never receive values for them.
                NewmaritimoRow("Puntal") = CartaporteInfo.Mercancias.TransporteMaritimo.Puntal
                NewmaritimoRow("PermisoTempNavegacion") = CartaporteInfo.Mercancias.TransporteMaritimo.PermisoTempNavegacion


                NewmaritimoRow.EndEdit()
                bdsTransporteMaritimo.HeaderTable.Rows.Add(NewmaritimoRow)


                If Not CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor Is Nothing Then
                    For Each contenedor In CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor
                        Dim newcontenedor = bdsTransporteMaritimo.DetailsTable.NewRow()
                        newcontenedor.BeginEdit()
                        newcontenedor("parent_row_guid") = guid
                        newcontenedor("TipoContenedor") = contenedor.TipoContenedor
                        newcontenedor("MatriculaContenedor") = contenedor.MatriculaContenedor
                        newcontenedor("NumPrecinto") = contenedor.NumPrecinto
                        ' IdCCPRelacionado, PlacaVMCCP and FechaCertificacionCCP are copied as
                        ' received, without the blank check the goods routine applies to
                        ' FechaCaducidad.
                        newcontenedor("IdCCPRelacionado") = contenedor.IdCCPRelacionado
                        newcontenedor("PlacaVMCCP") = contenedor.PlacaVMCCP
                        newcontenedor("FechaCertificacionCCP") = contenedor.FechaCertificacionCCP

                        newcontenedor.EndEdit()
                        bdsTransporteMaritimo.DetailsTable.Rows.Add(newcontenedor)
                    Next
                End If

                ' Trailers follow the header-plus-details pattern of the customs and guide blocks:
                ' a header row with only row_guid, then one detail row per trailer. An empty,
                ' non-null RemolquesCCP list still creates the header.
                If Not CartaporteInfo.Mercancias.TransporteMaritimo.RemolquesCCP Is Nothing Then
                    ' As with the customs and guide headers, row_guid is set before Rows.Add, so
                    ' the row enters the table already carrying its GUID, with no ParentCpGuid or
                    ' ComprobanteId.
                    Dim NewRemolqueCCP = bdsRemolqueCCP30.HeaderTable.NewRow()
                    NewRemolqueCCP("row_guid") = guid
                    bdsRemolqueCCP30.HeaderTable.Rows.Add(NewRemolqueCCP)

                    For Each RemolqueCCP In CartaporteInfo.Mercancias.TransporteMaritimo.RemolquesCCP
                        Dim NewRemolqueDet = bdsRemolqueCCP30.DetailsTable.NewRow()
                        NewRemolqueDet.BeginEdit()
                        NewRemolqueDet("parent_row_guid") = guid
                        NewRemolqueDet("SubTipoRemCCP") = RemolqueCCP.SubTipoRemCCP
                        NewRemolqueDet("PlacaCCP") = RemolqueCCP.PlacaCCP
                        NewRemolqueDet.EndEdit()
                        bdsRemolqueCCP30.DetailsTable.Rows.Add(NewRemolqueDet)
                    Next
                End If

            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the version 3.1 maritime node. It writes the same header, container and trailer rows
    ''' as the 3.0 version.
    ''' </summary>
    Private Sub ParseToDataTableTransporteMaritimo31(ByRef bdsTransporteMaritimo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                          ByRef bdsRemolqueCCP As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                          CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte,
                                         ComprobanteId As Decimal, id As String)
        ' A failure after the header has been added leaves the header, and any containers and
        ' trailers written so far, in their tables.
        Try

            ' Takes the CartaPorte31 type, the same input type as ParseToDataTableMercancias31.
            ' When both are called with the same id, the goods and maritime header rows share
            ' ParentCpGuid, their only common key.
            If CartaporteInfo.Mercancias.TransporteMaritimo IsNot Nothing Then

                ' This GUID is independent of the per-item goods GUIDs, so maritime rows and goods
                ' rows are never linked by row_guid.
                Dim guid = System.Guid.NewGuid.ToString()
                Dim NewmaritimoRow = bdsTransporteMaritimo.HeaderTable.NewRow()
                NewmaritimoRow.BeginEdit()
                NewmaritimoRow("ParentCpGuid") = id
                NewmaritimoRow("row_guid") = guid

                NewmaritimoRow("ComprobanteId") = ComprobanteId
                NewmaritimoRow("PermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.PermSCT
                NewmaritimoRow("TipoEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoEmbarcacion
                NewmaritimoRow("NacionalidadEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NacionalidadEmbarc
                NewmaritimoRow("TipoCarga") = CartaporteInfo.Mercancias.TransporteMaritimo.TipoCarga
                NewmaritimoRow("NumAutorizacionNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NumAutorizacionNaviero
                NewmaritimoRow("NumPermisoSCT") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPermisoSCT
                NewmaritimoRow("NombreAseguradora") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAseg
                NewmaritimoRow("NumPolizaSeguro") = CartaporteInfo.Mercancias.TransporteMaritimo.NumPolizaSeguro
                NewmaritimoRow("Matricula") = CartaporteInfo.Mercancias.TransporteMaritimo.Matricula
                NewmaritimoRow("NumeroOMI") = CartaporteInfo.Mercancias.TransporteMaritimo.NumeroOMI
                NewmaritimoRow("NombreEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreEmbarc
                NewmaritimoRow("LineaNaviera") = CartaporteInfo.Mercancias.TransporteMaritimo.LineaNaviera
                NewmaritimoRow("NombreAgenteNaviero") = CartaporteInfo.Mercancias.TransporteMaritimo.NombreAgenteNaviero
                NewmaritimoRow("NumViaje") = CartaporteInfo.Mercancias.TransporteMaritimo.NumViaje
                NewmaritimoRow("NumConocimientoEmbarque") = CartaporteInfo.Mercancias.TransporteMaritimo.NumConocEmbarc
                NewmaritimoRow("AnioEmbarcacion") = CartaporteInfo.Mercancias.TransporteMaritimo.AnioEmbarcacion
                NewmaritimoRow("UnidadesArqueoBruto") = CartaporteInfo.Mercancias.TransporteMaritimo.UnidadesDeArqBruto
                NewmaritimoRow("Eslora") = CartaporteInfo.Mercancias.TransporteMaritimo.Eslora
                NewmaritimoRow("Manga") = CartaporteInfo.Mercancias.TransporteMaritimo.Manga
                NewmaritimoRow("Calado") = CartaporteInfo.Mercancias.TransporteMaritimo.Calado
                ' Puntal and PermisoTempNavegacion are written here as in the 3.0 mapping, and
                ' NumeroCertificadoITC is again left out.
                NewmaritimoRow("Puntal") = CartaporteInfo.Mercancias.TransporteMaritimo.Puntal
                NewmaritimoRow("PermisoTempNavegacion") = CartaporteInfo.Mercancias.TransporteMaritimo.PermisoTempNavegacion


                NewmaritimoRow.EndEdit()
                bdsTransporteMaritimo.HeaderTable.Rows.Add(NewmaritimoRow)


                If Not CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor Is Nothing Then
                    For Each contenedor In CartaporteInfo.Mercancias.TransporteMaritimo.Contenedor
                        Dim newcontenedor = bdsTransporteMaritimo.DetailsTable.NewRow()
                        newcontenedor.BeginEdit()
                        newcontenedor("parent_row_guid") = guid
                        newcontenedor("TipoContenedor") = contenedor.TipoContenedor
                        newcontenedor("MatriculaContenedor") = contenedor.MatriculaContenedor
                        newcontenedor("NumPrecinto") = contenedor.NumPrecinto
                        ' The three extra container columns match the 3.0 routine and are likewise
                        ' copied without any check.
                        newcontenedor("IdCCPRelacionado") = contenedor.IdCCPRelacionado
                        newcontenedor("PlacaVMCCP") = contenedor.PlacaVMCCP
                        newcontenedor("FechaCertificacionCCP") = contenedor.FechaCertificacionCCP
                        newcontenedor.EndEdit()
                        bdsTransporteMaritimo.DetailsTable.Rows.Add(newcontenedor)
                    Next
                End If

                ' Trailers are written into bdsRemolqueCCP, whereas the 3.0 routine uses its own
                ' parameter bdsRemolqueCCP30; whether both point to the same dataset is up to the
                ' caller.
                If Not CartaporteInfo.Mercancias.TransporteMaritimo.RemolquesCCP Is Nothing Then
                    Dim NewRemolqueCCP = bdsRemolqueCCP.HeaderTable.NewRow()
                    NewRemolqueCCP("row_guid") = guid
                    bdsRemolqueCCP.HeaderTable.Rows.Add(NewRemolqueCCP)

                    For Each RemolqueCCP In CartaporteInfo.Mercancias.TransporteMaritimo.RemolquesCCP
                        Dim NewRemolqueDet = bdsRemolqueCCP.DetailsTable.NewRow()
                        NewRemolqueDet.BeginEdit()
                        NewRemolqueDet("parent_row_guid") = guid
                        NewRemolqueDet("SubTipoRemCCP") = RemolqueCCP.SubTipoRemCCP
                        NewRemolqueDet("PlacaCCP") = RemolqueCCP.PlacaCCP
                        NewRemolqueDet.EndEdit()
                        bdsRemolqueCCP.DetailsTable.Rows.Add(NewRemolqueDet)
                    Next
                End If
            End If
        Catch ex As Exception
            ' This is the same message-only rethrow as in the routines above.
            Throw New Exception(ex.Message)
        End Try
    End Sub

End Class
