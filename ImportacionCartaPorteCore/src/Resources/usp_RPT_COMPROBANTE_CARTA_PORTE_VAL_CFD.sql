CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_CFD(IN pIdMaestra INT)
BEGIN
    -- Printed format: the received invoice with its operation type.
    SELECT r.num_doc AS IdMaestra, r.UUID, r.Fecha, r.Serie, r.Folio, r.RfcEmisor, r.NombreEmisor, r.RfcReceptor, r.NombreReceptor,
           r.Total, r.Moneda, r.TipoComprobante, o.Descripcion AS TipoOperacion
    FROM <BOOKNAME> r
    LEFT JOIN <OperType> o ON o.num_doc = r.OperTypeId
    WHERE r.num_doc = pIdMaestra;
END
