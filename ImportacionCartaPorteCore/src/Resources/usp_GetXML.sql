CREATE PROCEDURE usp_GetXML<SATELITE>()
BEGIN
    -- One page of the pending invoices: the page size is the module's ControlPaginado row.
    DECLARE vRegistros INT DEFAULT 100;
    SELECT IFNULL(MAX(Registros), 100) INTO vRegistros FROM ControlPaginado WHERE Satelite = '<SATELITE>';
    SELECT m.<XML> AS CFDXML, m.num_doc AS ComprobanteId, c.UUID
    FROM <CONTROLIMPORTACION> c
    JOIN <TABLAMAESTRA> m ON m.num_doc = c.ComprobanteId
    WHERE c.EsCartaPorte = 1 AND c.CPImportado = 0
    ORDER BY c.num_doc
    LIMIT vRegistros;
END
