CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_AUTOTRANSPORTEDET(IN pIdMaestra INT)
BEGIN
    -- Printed format: the trailers of the road transport (its book's detail table).
    SELECT r.*
    FROM <BOOKNAMEDET> r
    JOIN <BOOKNAME> a ON a.num_doc = r.num_doc
    WHERE a.ComprobanteId = pIdMaestra
    ORDER BY r.num_det;
END
