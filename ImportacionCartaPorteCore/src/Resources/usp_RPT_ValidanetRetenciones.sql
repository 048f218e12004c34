CREATE PROCEDURE usp_RPT_ValidanetRetenciones(IN pIdMaestra INT)
BEGIN
    -- Printed format: the taxes withheld on the received invoice.
    SELECT h.UUID, h.SubTotal, h.TotalImpuestosRetenidos
    FROM <SRecibidas09> h
    WHERE h.ReceivedCFDId = pIdMaestra;
END
