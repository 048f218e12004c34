CREATE PROCEDURE usp_ValidAndInsertControlImportacion<SATELITE>()
BEGIN
    -- Registers the module's invoices that are not yet in the control table; those carrying a
    -- Carta Porte complement are marked EsCartaPorte and wait for the import (CPImportado = 0).
    INSERT INTO <CONTROLIMPORTACION> (row_guid, UUID, ComprobanteId, EsCartaPorte, CPImportado)
    SELECT UUID(), m.<UUID>, m.num_doc, CASE WHEN m.<XML> LIKE '%CartaPorte%' THEN 1 ELSE 0 END, 0
    FROM <TABLAMAESTRA> m
    WHERE m.<UUID> IS NOT NULL
      AND NOT EXISTS (SELECT 1 FROM <CONTROLIMPORTACION> c WHERE c.UUID = m.<UUID>)
      AND (1 = 1 <FILTRO>);
END
