CREATE PROCEDURE USP_RPT_GETFACTURASPAGOSVAL(IN pIdMaestra INT)
BEGIN
    -- Printed format: the invoices a payment receipt pays (complement versions 1.0 and 2.0).
    SELECT r.UUID,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//pago10:DoctoRelacionado/@IdDocumento'), ExtractValue(r.CFDXML, '//pago20:DoctoRelacionado/@IdDocumento'))) AS IdDocumentos,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//pago10:DoctoRelacionado/@ImpPagado'), ExtractValue(r.CFDXML, '//pago20:DoctoRelacionado/@ImpPagado'))) AS ImportesPagados
    FROM eFact_ReceivedCFD r
    WHERE r.num_doc = pIdMaestra;
END
