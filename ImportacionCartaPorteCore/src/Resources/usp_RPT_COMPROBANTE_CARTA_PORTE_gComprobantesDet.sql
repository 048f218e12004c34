CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_gComprobantesDet(IN pIdMaestra INT)
BEGIN
    -- Printed format: the invoice lines (detail table of the invoice header book).
    SELECT d.*
    FROM <BOOKNAME>DET d
    JOIN <BOOKNAME> h ON h.num_doc = d.num_doc
    WHERE h.IDMAESTRA<SAT> = pIdMaestra
    ORDER BY d.num_det;
END
