CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_AUTOTRANSPORTE(IN pIdMaestra INT)
BEGIN
    -- Printed format: the road transport (permit, insurance, vehicle).
    SELECT a.* FROM <BOOKNAME> a WHERE a.ComprobanteId = pIdMaestra;
END
