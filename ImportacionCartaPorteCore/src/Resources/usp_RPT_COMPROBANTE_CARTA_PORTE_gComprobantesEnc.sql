CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_gComprobantesEnc(IN pIdMaestra INT)
BEGIN
    -- Printed format: the invoice header (payment, use, amounts).
    SELECT h.* FROM <BOOKNAME> h WHERE h.IDMAESTRA<SAT> = pIdMaestra;
END
