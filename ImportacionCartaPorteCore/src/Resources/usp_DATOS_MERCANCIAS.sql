CREATE PROCEDURE usp_DATOS_MERCANCIAS_<SISTEMA>(IN pIdMaestra INT)
BEGIN
    -- Printed format: the goods, each with its customs declarations and identification guides.
    SELECT m.*,
           (SELECT GROUP_CONCAT(p.Pedimento SEPARATOR ', ') FROM <CartaPortePedimentossatDET> p WHERE p.parent_row_guid = m.row_guid) AS Pedimentos,
           (SELECT GROUP_CONCAT(g.NumeroGuiaIdentificacion SEPARATOR ', ') FROM <CartaPorteGuiasIdentificacionsatDET> g WHERE g.parent_row_guid = m.row_guid) AS GuiasIdentificacion
    FROM <BOOKNAME> m
    WHERE m.ComprobanteId = pIdMaestra
    ORDER BY m.num_doc;
END
