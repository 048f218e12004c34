CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_Ubicaciones(IN pIdMaestra INT)
BEGIN
    -- Printed format: every place of the route, in order.
    SELECT u.* FROM <BOOKNAME> u
    WHERE u.ComprobanteId = pIdMaestra
    ORDER BY u.num_doc;
END
