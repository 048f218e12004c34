SELECT m.num_doc AS Id, m.UUID AS UUID, m.FECHA AS Fecha, m.SERIE AS Serie, m.FOLIO AS Folio,
       m.RFCEMISOR AS RfcEmisor, m.NOMBREEMISOR AS NombreEmisor, m.RFCRECEPTOR AS RfcReceptor, m.NOMBRERECEPTOR AS NombreReceptor,
       m.TOTAL AS Total, m.MONEDA AS Moneda, m.TIPOCOMPROBANTE AS TipoComprobante, m.ESTATUS AS Estatus, cp.Version AS VersionCartaPorte
FROM <BOOKNAME> m
JOIN ComplementoCartaPorteGDT cp ON cp.ComprobanteId = m.num_doc
WHERE YEAR(m.FECHA) = @ANIO AND MONTH(m.FECHA) = @MES
  AND (IFNULL(@RFC, '') = '' OR m.RFCEMISOR = @RFC OR m.RFCRECEPTOR = @RFC)
  AND (@CANCELADOS = 'SI' OR IFNULL(m.ESTATUS, '') <> 'CANCELADO')
ORDER BY m.FECHA, m.num_doc
