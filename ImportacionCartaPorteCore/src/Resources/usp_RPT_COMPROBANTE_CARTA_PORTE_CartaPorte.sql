CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_CartaPorte(IN pIdMaestra INT)
BEGIN
    -- Printed format: the Carta Porte complement of the invoice.
    SELECT c.* FROM ComplementoCartaPorte<SISTEMA> c WHERE c.ComprobanteId = pIdMaestra;
END
