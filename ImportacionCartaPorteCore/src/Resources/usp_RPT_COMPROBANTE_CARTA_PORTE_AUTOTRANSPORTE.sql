CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_AUTOTRANSPORTE(IN pIdMaestra INT)
BEGIN
    -- Printed format: the road transport (permit, insurance, vehicle) and the plates of its trailers.
    SELECT a.*, (SELECT GROUP_CONCAT(r.Placa SEPARATOR ', ') FROM <BOOKNAMEDET> r WHERE r.num_doc = a.num_doc) AS PlacasRemolques
    FROM <BOOKNAME> a WHERE a.ComprobanteId = pIdMaestra;
END
