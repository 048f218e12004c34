CREATE PROCEDURE usp_RPT_GETCOMPROBANTESVAL(IN pIdMaestra INT)
BEGIN
    -- Printed format: the received invoice with its lines.
    SELECT r.UUID, r.Fecha, r.RfcEmisor, r.NombreEmisor, r.Total, d.ClaveProdServ, d.Cantidad, d.ClaveUnidad, d.Descripcion, d.ValorUnitario, d.Importe
    FROM <eFact_ReceivedCFD> r
    JOIN <SRecibidas09> h ON h.ReceivedCFDId = r.num_doc
    JOIN <SRecibidas09D> d ON d.num_doc = h.num_doc
    WHERE r.num_doc = pIdMaestra
    ORDER BY d.num_det;
END
