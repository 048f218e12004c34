CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09DET(IN pIdMaestra INT)
BEGIN
    -- Printed format: the lines of the received invoice.
    SELECT d.*
    FROM <BOOKNAME> d
    JOIN <BOOKNAMEENC> h ON h.num_doc = d.num_doc
    WHERE h.ReceivedCFDId = pIdMaestra
    ORDER BY d.num_det;
END
