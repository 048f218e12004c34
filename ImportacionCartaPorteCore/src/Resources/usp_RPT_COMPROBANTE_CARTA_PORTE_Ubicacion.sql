CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_Ubicacion(IN pIdMaestra INT)
BEGIN
    -- Printed format: the place of origin.
    SELECT u.* FROM <BOOKNAME> u
    WHERE u.ComprobanteId = pIdMaestra AND u.TipoUbicacion = 'Origen'
    ORDER BY u.num_doc
    LIMIT 1;
END
