SELECT r.num_doc AS Id, r.UUID AS UUID, r.Fecha AS Fecha, r.Serie AS Serie, r.Folio AS Folio,
       r.RfcEmisor AS RfcEmisor, r.NombreEmisor AS NombreEmisor, r.RfcReceptor AS RfcReceptor, r.NombreReceptor AS NombreReceptor,
       r.Total AS Total, r.Moneda AS Moneda, r.TipoComprobante AS TipoComprobante, o.Descripcion AS TipoOperacion, r.Estatus AS Estatus,
       cp.Version AS VersionCartaPorte
FROM <TABLENAME> r
JOIN ComplementoCartaPorteVAL cp ON cp.ComprobanteId = r.num_doc
LEFT JOIN <TABLENAME2> o ON o.num_doc = r.OperTypeId
WHERE YEAR(r.Fecha) = @ANIO AND MONTH(r.Fecha) = @MES
  AND (IFNULL(@RFC, '') = '' OR r.RfcEmisor = @RFC OR r.RfcReceptor = @RFC)
  AND (@CANCELADOS = 'SI' OR IFNULL(r.Estatus, '') <> 'CANCELADO')
ORDER BY r.Fecha, r.num_doc
