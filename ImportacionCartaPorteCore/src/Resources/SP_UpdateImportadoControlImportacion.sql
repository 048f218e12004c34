CREATE PROCEDURE SP_UpdateImportadoControlImportacion<SATELITE>()
BEGIN
    -- Marks imported the invoices that now have a complement row; failed ones stay pending.
    UPDATE <CONTROLIMPORTACION> c
    SET c.CPImportado = 1
    WHERE c.CPImportado = 0
      AND EXISTS (SELECT 1 FROM <COMPLEMENTOCARTAPORTE> cp WHERE cp.ComprobanteId = c.ComprobanteId);
END
