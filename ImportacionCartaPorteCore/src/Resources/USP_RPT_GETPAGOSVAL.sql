CREATE PROCEDURE USP_RPT_GETPAGOSVAL(IN pIdMaestra INT)
BEGIN
    -- Printed format: the payments of a payment receipt (complement versions 1.0 and 2.0).
    SELECT r.UUID,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//pago10:Pago/@FechaPago'), ExtractValue(r.CFDXML, '//pago20:Pago/@FechaPago'))) AS FechaPago,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//pago10:Pago/@FormaDePagoP'), ExtractValue(r.CFDXML, '//pago20:Pago/@FormaDePagoP'))) AS FormaDePago,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//pago10:Pago/@Monto'), ExtractValue(r.CFDXML, '//pago20:Pago/@Monto'))) AS Monto
    FROM eFact_ReceivedCFD r
    WHERE r.num_doc = pIdMaestra;
END
