CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09Enc(IN pIdMaestra INT)
BEGIN
    -- Printed format: the amounts of the received invoice.
    SELECT h.* FROM <BOOKNAME> h WHERE h.ReceivedCFDId = pIdMaestra;
END
