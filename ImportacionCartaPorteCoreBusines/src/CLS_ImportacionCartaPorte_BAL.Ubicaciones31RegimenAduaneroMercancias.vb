' Turns parsed Carta Porte complement objects (versions 1.0, 2.0, 3.0 and 3.1) into rows on
' CLS_BookDataset header and detail tables. Each routine walks one collection of the complement
' and builds a DataRow per element. It stamps the row with the caller's parent guid (id) and
' ComprobanteId, copies the element's fields into named columns and appends the row. The Mercancia
' routines generate a fresh GUID per goods item and store it as row_guid on the goods row. The
' same GUID goes into parent_row_guid on the transport-quantity, pedimento, guide and
' customs-document rows, which is the only link back to the goods row. Any exception is rethrown
' as a new Exception that carries just the message text.
Imports ImportacionCartaPorteCore.DataAccessLayer
Imports System.Windows.Forms
Imports CFDLib.Entities.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Partial Public Class CLS_ImportacionCartaPorte_BAL

#Region "CartaPorteUbicaciones"

    ''' <summary>
    ''' Adds one HeaderTable row per Ubicacion of a 3.1 complement. When Ubicaciones is Nothing no
    ''' rows are added and no error is raised. The target table must define every column named
    ''' below, or the indexer throws, and that error is rewrapped by the Catch.
    ''' </summary>
    Private Sub ParseToDataTableCartaPorteUbicaciones31(ByRef bdsCartaPorteUbicaciones As CLS_BookDataset,
                                                       ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte,
                                                       ByVal ComprobanteId As Decimal,
                                                       ByVal id As String)
        Try
            If CartaporteInfo.Ubicaciones IsNot Nothing Then
                ' The total count is kept so that each location's position can be compared with
                ' the last one when computing Intermedio.
                Dim ubicacionCount As Integer = CartaporteInfo.Ubicaciones.Length
                Dim ubicacionIndex As Integer = 0
                For Each item In CartaporteInfo.Ubicaciones
                    ' The index is incremented before use, so it is 1-based: the first location is
                    ' 1 and the last equals ubicacionCount.
                    ubicacionIndex += 1
                    Dim drCartaPorteUbicaciones As DataRow = bdsCartaPorteUbicaciones.HeaderTable.NewRow()
                    drCartaPorteUbicaciones.BeginEdit()

                    drCartaPorteUbicaciones("ParentCpGuid") = id
                    drCartaPorteUbicaciones("ComprobanteId") = ComprobanteId
                    drCartaPorteUbicaciones("TipoEstacion") = item.TipoEstacion

                    ' Without a Domicilio the ten address columns are not assigned, so they keep
                    ' whatever default the table gives a new row.
                    If item.Domicilio IsNot Nothing Then
                        drCartaPorteUbicaciones("Pais") = item.Domicilio.Pais
                        drCartaPorteUbicaciones("Calle") = item.Domicilio.Calle
                        drCartaPorteUbicaciones("NumeroExterior") = item.Domicilio.NumeroExterior
                        drCartaPorteUbicaciones("NumeroInterior") = item.Domicilio.NumeroInterior
                        drCartaPorteUbicaciones("Colonia") = item.Domicilio.Colonia
                        drCartaPorteUbicaciones("Localidad") = item.Domicilio.Localidad
                        drCartaPorteUbicaciones("Referencia") = item.Domicilio.Referencia
                        drCartaPorteUbicaciones("Municipio") = item.Domicilio.Municipio
                        drCartaPorteUbicaciones("Estado") = item.Domicilio.Estado
                        drCartaPorteUbicaciones("CodigoPostal") = item.Domicilio.CodigoPostal
                    End If

                    ' True only for positions strictly between the first and the last. With 4
                    ' locations the indexes run 1..4 and only 2 and 3 are marked intermediate.
                    ' With one or two locations no row is intermediate.
                    drCartaPorteUbicaciones("Intermedio") = If(ubicacionIndex > 1 And ubicacionIndex < ubicacionCount, True, False)
                    drCartaPorteUbicaciones("DistanciaRecorrida") = item.DistanciaRecorrida
                    ' Each Replace removes every occurrence of its text, not only a leading
                    ' prefix. For example "OR000001" becomes "000001" and "DE000002" becomes
                    ' "000002". A Nothing IDUbicacion raises NullReferenceException here, which
                    ' the Catch rewraps.
                    drCartaPorteUbicaciones("IDUbicacion") = item.IDUbicacion.Replace("OR", "").Replace("DE", "")
                    drCartaPorteUbicaciones("NombreEstacion") = item.NombreEstacion
                    ' Stored as its string form rather than the raw value, so the column receives
                    ' text.
                    drCartaPorteUbicaciones("NavegacionTrafico") = item.NavegacionTrafico.ToString
                    drCartaPorteUbicaciones("ResidenciaFiscal") = item.ResidenciaFiscal
                    drCartaPorteUbicaciones("NumEstacion") = item.NumEstacion
                    drCartaPorteUbicaciones("NumRegIdTrib") = item.NumRegIdTrib
                    drCartaPorteUbicaciones("FechaHora") = item.FechaHoraSalidaLlegada
                    drCartaPorteUbicaciones("Nombre") = item.NombreRemitenteDestinatario
                    drCartaPorteUbicaciones("RFC") = item.RFCRemitenteDestinatario
                    ' A location counts as foreign exactly when NumRegIdTrib holds some
                    ' non-whitespace text. Nothing, empty or all-blank gives False.
                    drCartaPorteUbicaciones("Extranjero") = If(String.IsNullOrWhiteSpace(item.NumRegIdTrib), False, True)
                    ' Upper-casing makes the stored text independent of how the value's ToString
                    ' capitalises it.
                    drCartaPorteUbicaciones("TipoUbicacion") = item.TipoUbicacion.ToString.ToUpper

                    ' EndEdit closes the edit opened above before the row is attached. Rows.Add is
                    ' where table constraints are checked against the finished row.
                    drCartaPorteUbicaciones.EndEdit()
                    bdsCartaPorteUbicaciones.HeaderTable.Rows.Add(drCartaPorteUbicaciones)
                Next
            End If
        Catch ex As Exception
            ' The method name is prefixed so the caller can tell which parser failed. Only the
            ' message text survives; the original exception is not attached as InnerException, so
            ' its stack trace is lost.
            Throw New Exception("ParseToDataTableCartaPorteUbicaciones31: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one HeaderTable row per RegimenAduanero entry of a 3.1 complement, tagged with the same
    ''' parent guid and ComprobanteId as the location rows. A Nothing collection adds nothing.
    ''' </summary>
    Private Sub ParseToDataTableCartaPorteRegimenAduaneroCCP31(ByRef bdsCartaPorteRegimenAduaneroCCP As CLS_BookDataset,
                                                       ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte31.CartaPorte,
                                                       ByVal ComprobanteId As Decimal,
                                                       ByVal id As String)
        Try
            If CartaporteInfo.RegimenesAduaneros IsNot Nothing Then
                Dim regimenCount As Integer = CartaporteInfo.RegimenesAduaneros.Length
                Dim regimenIndex As Integer = 0
                For Each item In CartaporteInfo.RegimenesAduaneros
                    regimenIndex += 1
                    Dim drCartaPorteRegimenAduaneroCCP As DataRow = bdsCartaPorteRegimenAduaneroCCP.HeaderTable.NewRow()
                    drCartaPorteRegimenAduaneroCCP.BeginEdit()

                    drCartaPorteRegimenAduaneroCCP("ParentCpGuid") = id
                    drCartaPorteRegimenAduaneroCCP("ComprobanteId") = ComprobanteId

                    ' Only the régimen value itself is copied. The row has no row_guid, so nothing
                    ' can hang detail rows from it.
                    drCartaPorteRegimenAduaneroCCP("RegimenAduanero") = item.RegimenAduanero

                    drCartaPorteRegimenAduaneroCCP.EndEdit()
                    bdsCartaPorteRegimenAduaneroCCP.HeaderTable.Rows.Add(drCartaPorteRegimenAduaneroCCP)
                Next
            End If
        Catch ex As Exception
            ' Rewrapped with the method name, as in the location parser; only the message is kept.
            Throw New Exception("ParseToDataTableCartaPorteRegimenAduaneroCCP31: " + ex.Message)
        End Try
    End Sub

#End Region


#Region "Mercancia1.0"

    ''' <summary>
    ''' Handles the 1.0 complement type. Each goods item becomes a HeaderTable row, and its
    ''' CantidadTransporta entries become DetailsTable rows in the same dataset.
    ''' </summary>
    Private Sub ParseToDataTableMercancias(ByRef bdsMercancia As CLS_BookDataset,
                                           ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte.CartaPorte,
                                           ByVal ComprobanteId As Decimal,
                                           ByVal id As String)
        Try
            ' Only Mercancia is tested for Nothing. Mercancias itself is dereferenced directly, so
            ' the caller must supply a complement whose Mercancias is present.
            If CartaporteInfo.Mercancias.Mercancia IsNot Nothing Then
                For Each item In CartaporteInfo.Mercancias.Mercancia
                    ' A new GUID per goods item is the key that ties its detail rows to it. Since
                    ' it is generated here, repeated imports of the same document yield different
                    ' keys.
                    Dim MercanciaGuid As String = System.Guid.NewGuid.ToString()
                    Dim drMercancia As DataRow = bdsMercancia.HeaderTable.NewRow()
                    drMercancia.BeginEdit()

                    drMercancia("ParentCpGuid") = id
                    drMercancia("row_guid") = MercanciaGuid
                    drMercancia("ComprobanteId") = ComprobanteId
                    drMercancia("BienesTransportados") = item.BienesTransp
                    drMercancia("ClaveUnidad") = item.ClaveUnidad
                    drMercancia("ClaveSTCC") = item.ClaveSTCC
                    drMercancia("Moneda") = item.Moneda
                    drMercancia("CveMaterialPeligroso") = item.CveMaterialPeligroso
                    drMercancia("Embalaje") = item.Embalaje
                    drMercancia("FraccionArancelaria") = item.FraccionArancelaria
                    drMercancia("Descripcion") = item.Descripcion
                    drMercancia("Unidad") = item.Unidad
                    drMercancia("Dimensiones") = item.Dimensiones
                    drMercancia("DescripcionEmbalaje") = item.DescripEmbalaje
                    drMercancia("UUIDComercioExterior") = item.UUIDComercioExt
                    drMercancia("MaterialPeligroso") = item.MaterialPeligroso
                    drMercancia("Cantidad") = item.Cantidad
                    drMercancia("PesoEnKg") = item.PesoEnKg
                    drMercancia("ValorMercancia") = item.ValorMercancia
                    ' Without DetalleMercancia the five Det* columns stay at the new row's
                    ' defaults.
                    If item.DetalleMercancia IsNot Nothing Then
                        drMercancia("DetUnidadPeso") = item.DetalleMercancia.UnidadPeso
                        drMercancia("DetPesoBruto") = item.DetalleMercancia.PesoBruto
                        drMercancia("DetPesoNeto") = item.DetalleMercancia.PesoNeto
                        drMercancia("DetPesoTara") = item.DetalleMercancia.PesoTara
                        drMercancia("DetNumPiezas") = item.DetalleMercancia.NumPiezas
                    End If
                    drMercancia.EndEdit()
                    ' The goods row is added before its details, so the parent key already exists
                    ' in HeaderTable when detail rows referencing it are added.
                    bdsMercancia.HeaderTable.Rows.Add(drMercancia)

                    ' A goods item with no CantidadTransporta produces only its header row.
                    If item.CantidadTransporta IsNot Nothing Then
                        For Each cantidadTransporta In item.CantidadTransporta
                            Dim drCantidadTransporta As DataRow = bdsMercancia.DetailsTable.NewRow()
                            drCantidadTransporta.BeginEdit()
                            drCantidadTransporta("parent_row_guid") = MercanciaGuid
                            ' Origin ids only lose "OR" and destination ids only lose "DE".
                            ' "OR000001" becomes "000001", matching the stripped IDUbicacion
                            ' values produced by the location parser.
                            drCantidadTransporta("IDOrigen") = cantidadTransporta.IDOrigen.Replace("OR", "")
                            drCantidadTransporta("IDDestino") = cantidadTransporta.IDDestino.Replace("DE", "")
                            ' The source property is CvesTransporte and lands in the CveTransporte
                            ' column.
                            drCantidadTransporta("CveTransporte") = cantidadTransporta.CvesTransporte
                            drCantidadTransporta("CantidadTransporta") = cantidadTransporta.Cantidad
                            drCantidadTransporta.EndEdit()
                            bdsMercancia.DetailsTable.Rows.Add(drCantidadTransporta)
                        Next
                    End If

                Next
            End If
        Catch ex As Exception
            ' Unlike the location parser, no method name is prefixed, and only the message text is
            ' preserved.
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

#Region "Mercancia2.0"

    ''' <summary>
    ''' Handles the 2.0 complement type. Besides goods and transport quantities, it fills two more
    ''' datasets, one for pedimentos and one for identification guides, each keyed by the goods
    ''' item's GUID.
    ''' </summary>
    Private Sub ParseToDataTableMercancias20(
                                           ByRef bdsMercancia As CLS_BookDataset,
                                           ByRef bdsPedimentos As CLS_BookDataset,
                                           ByRef bdsGuiasIdentificacion As CLS_BookDataset,
                                           ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte20.CartaPorte,
                                           ByVal ComprobanteId As Decimal,
                                           ByVal id As String
                                   )
        Try
            ' As in the 1.0 parser, Mercancias must be non-Nothing; only its Mercancia array is
            ' checked.
            If CartaporteInfo.Mercancias.Mercancia IsNot Nothing Then
                For Each item In CartaporteInfo.Mercancias.Mercancia
                    Dim MercanciaGuid As String = System.Guid.NewGuid.ToString()
                    Dim drMercancia As DataRow = bdsMercancia.HeaderTable.NewRow()
                    drMercancia.BeginEdit()

                    drMercancia("ParentCpGuid") = id
                    drMercancia("row_guid") = MercanciaGuid
                    drMercancia("ComprobanteId") = ComprobanteId
                    drMercancia("BienesTransportados") = item.BienesTransp
                    drMercancia("ClaveSTCC") = item.ClaveSTCC
                    drMercancia("Descripcion") = item.Descripcion
                    drMercancia("Cantidad") = item.Cantidad
                    drMercancia("ClaveUnidad") = item.ClaveUnidad
                    drMercancia("Unidad") = item.Unidad
                    drMercancia("Dimensiones") = item.Dimensiones
                    drMercancia("MaterialPeligroso") = item.MaterialPeligroso
                    drMercancia("CveMaterialPeligroso") = item.CveMaterialPeligroso
                    drMercancia("Embalaje") = item.Embalaje
                    drMercancia("DescripcionEmbalaje") = item.DescripEmbalaje
                    drMercancia("PesoEnKg") = item.PesoEnKg
                    drMercancia("ValorMercancia") = item.ValorMercancia
                    drMercancia("Moneda") = item.Moneda
                    drMercancia("FraccionArancelaria") = item.FraccionArancelaria
                    drMercancia("UUIDComercioExterior") = item.UUIDComercioExt

                    If item.DetalleMercancia IsNot Nothing Then
                        ' In 2.0 the weight unit property is UnidadPesoMerc, but it is written to
                        ' the same DetUnidadPeso column as the 1.0 UnidadPeso. This keeps the
                        ' column layout shared across versions.
                        drMercancia("DetUnidadPeso") = item.DetalleMercancia.UnidadPesoMerc
                        drMercancia("DetPesoBruto") = item.DetalleMercancia.PesoBruto
                        drMercancia("DetPesoNeto") = item.DetalleMercancia.PesoNeto
                        drMercancia("DetPesoTara") = item.DetalleMercancia.PesoTara
                        drMercancia("DetNumPiezas") = item.DetalleMercancia.NumPiezas
                    End If
                    drMercancia.EndEdit()
                    bdsMercancia.HeaderTable.Rows.Add(drMercancia)

                    ' Transport-quantity rows are built exactly as in the 1.0 parser, including
                    ' the "OR"/"DE" stripping.
                    If item.CantidadTransporta IsNot Nothing Then
                        For Each cantidadTransporta In item.CantidadTransporta
                            Dim drCantidadTransporta As DataRow = bdsMercancia.DetailsTable.NewRow()
                            drCantidadTransporta.BeginEdit()
                            drCantidadTransporta("parent_row_guid") = MercanciaGuid
                            drCantidadTransporta("IDOrigen") = cantidadTransporta.IDOrigen.Replace("OR", "")
                            drCantidadTransporta("IDDestino") = cantidadTransporta.IDDestino.Replace("DE", "")
                            drCantidadTransporta("CveTransporte") = cantidadTransporta.CvesTransporte
                            drCantidadTransporta("CantidadTransporta") = cantidadTransporta.Cantidad
                            drCantidadTransporta.EndEdit()
                            bdsMercancia.DetailsTable.Rows.Add(drCantidadTransporta)
                        Next
                    End If

                    ' When Pedimentos is present, one header row carrying only the goods GUID is
                    ' added first. It is written without BeginEdit/EndEdit because it is added
                    ' straight away. A non-Nothing but empty array still creates this header row
                    ' with no detail rows under it.
                    If item.Pedimentos IsNot Nothing Then
                        Dim pedimento As DataRow = bdsPedimentos.HeaderTable.NewRow()
                        pedimento("row_guid") = MercanciaGuid
                        bdsPedimentos.HeaderTable.Rows.Add(pedimento)

                        ' Every pedimento becomes its own detail row under the goods GUID, so one
                        ' goods item can list several pedimentos.
                        For Each pedimentoItem In item.Pedimentos
                            Dim drPedimento As DataRow = bdsPedimentos.DetailsTable.NewRow()
                            drPedimento.BeginEdit()
                            drPedimento("parent_row_guid") = MercanciaGuid
                            drPedimento("Pedimento") = pedimentoItem.Pedimento
                            drPedimento.EndEdit()

                            bdsPedimentos.DetailsTable.Rows.Add(drPedimento)
                        Next
                    End If

                    ' Guides follow the same pattern as pedimentos: one GUID-only header row, then
                    ' one detail row per guide.
                    If item.GuiasIdentificacion IsNot Nothing Then
                        Dim guia As DataRow = bdsGuiasIdentificacion.HeaderTable.NewRow()
                        guia("row_guid") = MercanciaGuid
                        bdsGuiasIdentificacion.HeaderTable.Rows.Add(guia)

                        For Each guiaItem In item.GuiasIdentificacion
                            Dim drGuia As DataRow = bdsGuiasIdentificacion.DetailsTable.NewRow()
                            drGuia.BeginEdit()
                            drGuia("parent_row_guid") = MercanciaGuid
                            drGuia("NumeroGuiaIdentificacion") = guiaItem.NumeroGuiaIdentificacion
                            ' The guide's description property DescripGuiaIdentificacion is stored
                            ' under the plain Descripcion column of the guide detail table.
                            drGuia("Descripcion") = guiaItem.DescripGuiaIdentificacion
                            drGuia("Peso") = guiaItem.PesoGuiaIdentificacion
                            drGuia.EndEdit()

                            bdsGuiasIdentificacion.DetailsTable.Rows.Add(drGuia)
                        Next
                    End If

                Next
            End If
        Catch ex As Exception
            ' Rewrapped with only the message, as in the 1.0 parser.
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

#Region "Mercancia3.0"
    ''' <summary>
    ''' Handles the 3.0 complement type. The goods row gains the COFEPRIS and related product
    ''' columns, and customs documentation replaces pedimentos as the second linked dataset.
    ''' </summary>
    Private Sub ParseToDataTableMercancias30(
                                           ByRef bdsMercancia As CLS_BookDataset,
                                           ByRef bdsDocumentacionAduanera30 As CLS_BookDataset,
                                           ByRef bdsGuiasIdentificacion As CLS_BookDataset,
                                           ByVal CartaporteInfo As CFDLib.Entities.Complementos.CartaPorte30.CartaPorte,
                                           ByVal ComprobanteId As Decimal,
                                           ByVal id As String
                                   )
        Try
            ' Mercancias must be non-Nothing here too; only its Mercancia array is checked.
            If CartaporteInfo.Mercancias.Mercancia IsNot Nothing Then
                For Each item In CartaporteInfo.Mercancias.Mercancia
                    Dim MercanciaGuid As String = System.Guid.NewGuid.ToString()
                    Dim drMercancia As DataRow = bdsMercancia.HeaderTable.NewRow()
                    drMercancia.BeginEdit()

                    drMercancia("ParentCpGuid") = id
                    drMercancia("row_guid") = MercanciaGuid
                    drMercancia("ComprobanteId") = ComprobanteId
                    drMercancia("BienesTransportados") = item.BienesTransp
                    drMercancia("ClaveSTCC") = item.ClaveSTCC
                    drMercancia("Descripcion") = item.Descripcion
                    drMercancia("Cantidad") = item.Cantidad
                    drMercancia("ClaveUnidad") = item.ClaveUnidad
                    drMercancia("Unidad") = item.Unidad
                    drMercancia("Dimensiones") = item.Dimensiones
                    drMercancia("MaterialPeligroso") = item.MaterialPeligroso
                    drMercancia("CveMaterialPeligroso") = item.CveMaterialPeligroso
                    drMercancia("Embalaje") = item.Embalaje
                    drMercancia("DescripcionEmbalaje") = item.DescripEmbalaje
                    drMercancia("PesoEnKg") = item.PesoEnKg
                    drMercancia("ValorMercancia") = item.ValorMercancia
                    drMercancia("Moneda") = item.Moneda
                    drMercancia("FraccionArancelaria") = item.FraccionArancelaria
                    drMercancia("UUIDComercioExterior") = item.UUIDComercioExt
                    ' The columns from SectorCOFEPRIS through DescripcionMateria are copied
                    ' unconditionally, except FechaCaducidad, which is guarded below.
                    drMercancia("SectorCOFEPRIS") = item.SectorCOFEPRIS
                    drMercancia("NombreIngredienteActivo") = item.NombreIngredienteActivo
                    drMercancia("NomQuimico") = item.NomQuimico
                    drMercancia("DenominacionGenericaProd") = item.DenominacionGenericaProd
                    drMercancia("DenominacionDistintivaProd") = item.DenominacionDistintivaProd
                    drMercancia("Fabricante") = item.Fabricante
                    ' The expiry date is written only when it holds non-blank text. Otherwise the
                    ' column keeps its default, so a blank string is never assigned to it.
                    If Not String.IsNullOrWhiteSpace(item.FechaCaducidad) Then
                        drMercancia("FechaCaducidad") = item.FechaCaducidad
                    End If

                    drMercancia("LoteMedicamento") = item.LoteMedicamento
                    drMercancia("FormaFarmaceutica") = item.FormaFarmaceutica
                    drMercancia("CondicionesEspTransp") = item.CondicionesEspTransp
                    drMercancia("RegistroSanitarioFolioAutorizacion") = item.RegistroSanitarioFolioAutorizacion
                    drMercancia("PermisoImportacion") = item.PermisoImportacion
                    drMercancia("FolioImpoVUCEM") = item.FolioImpoVUCEM
                    drMercancia("NumCAS") = item.NumCAS
                    drMercancia("RazonSocialEmpImp") = item.RazonSocialEmpImp
                    drMercancia("NumRegSanPlagCOFEPRIS") = item.NumRegSanPlagCOFEPRIS
                    drMercancia("DatosFabricante") = item.DatosFabricante
                    drMercancia("DatosFormulador") = item.DatosFormulador
                    drMercancia("DatosMaquilador") = item.DatosMaquilador
                    drMercancia("UsoAutorizado") = item.UsoAutorizado
                    drMercancia("TipoMateria") = item.TipoMateria
                    drMercancia("DescripcionMateria") = item.DescripcionMateria

                    If item.DetalleMercancia IsNot Nothing Then
                        ' As in 2.0, UnidadPesoMerc feeds the shared DetUnidadPeso column.
                        drMercancia("DetUnidadPeso") = item.DetalleMercancia.UnidadPesoMerc
                        drMercancia("DetPesoBruto") = item.DetalleMercancia.PesoBruto
                        drMercancia("DetPesoNeto") = item.DetalleMercancia.PesoNeto
                        drMercancia("DetPesoTara") = item.DetalleMercancia.PesoTara
                        drMercancia("DetNumPiezas") = item.DetalleMercancia.NumPiezas
                    End If
                    drMercancia.EndEdit()
                    bdsMercancia.HeaderTable.Rows.Add(drMercancia)

                    ' Transport-quantity rows are identical to those of the earlier versions and
                    ' are keyed by this item's GUID.
                    If item.CantidadTransporta IsNot Nothing Then
                        For Each cantidadTransporta In item.CantidadTransporta
                            Dim drCantidadTransporta As DataRow = bdsMercancia.DetailsTable.NewRow()
                            drCantidadTransporta.BeginEdit()
                            drCantidadTransporta("parent_row_guid") = MercanciaGuid
                            drCantidadTransporta("IDOrigen") = cantidadTransporta.IDOrigen.Replace("OR", "")
                            drCantidadTransporta("IDDestino") = cantidadTransporta.IDDestino.Replace("DE", "")
                            drCantidadTransporta("CveTransporte") = cantidadTransporta.CvesTransporte
                            drCantidadTransporta("CantidadTransporta") = cantidadTransporta.Cantidad
                            drCantidadTransporta.EndEdit()
                            bdsMercancia.DetailsTable.Rows.Add(drCantidadTransporta)
                        Next
                    End If

                    ' Mirrors the 2.0 pedimento handling. A GUID-only header row is added, and it
                    ' is added even when the array is empty, followed by one detail row per
                    ' customs document.
                    If item.DocumentacionAduanera IsNot Nothing Then
                        Dim doc As DataRow = bdsDocumentacionAduanera30.HeaderTable.NewRow()
                        doc("row_guid") = MercanciaGuid
                        bdsDocumentacionAduanera30.HeaderTable.Rows.Add(doc)

                        For Each docItem In item.DocumentacionAduanera
                            Dim drDoc As DataRow = bdsDocumentacionAduanera30.DetailsTable.NewRow()
                            drDoc.BeginEdit()
                            drDoc("parent_row_guid") = MercanciaGuid
                            ' Each document row copies its type, pedimento number, identifier and
                            ' importer RFC as given. Any of them left unset in the source is
                            ' stored as delivered.
                            drDoc("TipoDocumento") = docItem.TipoDocumento
                            drDoc("NumPedimento") = docItem.NumPedimento
                            drDoc("IdentDocAduanero") = docItem.IdentDocAduanero
                            drDoc("RFCImpo") = docItem.RFCImpo
                            drDoc.EndEdit()

                            bdsDocumentacionAduanera30.DetailsTable.Rows.Add(drDoc)
                        Next
                    End If

                    ' Guide rows are produced exactly as in the 2.0 parser, under the same goods
                    ' GUID.
                    If item.GuiasIdentificacion IsNot Nothing Then
                        Dim guia As DataRow = bdsGuiasIdentificacion.HeaderTable.NewRow()
                        guia("row_guid") = MercanciaGuid
                        bdsGuiasIdentificacion.HeaderTable.Rows.Add(guia)

                        For Each guiaItem In item.GuiasIdentificacion
                            Dim drGuia As DataRow = bdsGuiasIdentificacion.DetailsTable.NewRow()
                            drGuia.BeginEdit()
                            drGuia("parent_row_guid") = MercanciaGuid
                            drGuia("NumeroGuiaIdentificacion") = guiaItem.NumeroGuiaIdentificacion
                            drGuia("Descripcion") = guiaItem.DescripGuiaIdentificacion
                            drGuia("Peso") = guiaItem.PesoGuiaIdentificacion
                            drGuia.EndEdit()

                            bdsGuiasIdentificacion.DetailsTable.Rows.Add(drGuia)
                        Next
                    End If

                Next
            End If
        Catch ex As Exception
            ' Only the message text is kept when rethrowing, matching the other Mercancia parsers.
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region


End Class
