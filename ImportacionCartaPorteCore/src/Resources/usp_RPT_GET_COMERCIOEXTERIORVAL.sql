CREATE PROCEDURE usp_RPT_GET_COMERCIOEXTERIORVAL(IN pIdMaestra INT)
BEGIN
    -- Printed format: the foreign trade complement (versions 1.1 and 2.0) of the received invoice.
    SELECT r.UUID,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//cce11:ComercioExterior/@ClaveDePedimento'), ExtractValue(r.CFDXML, '//cce20:ComercioExterior/@ClaveDePedimento'))) AS ClaveDePedimento,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//cce11:ComercioExterior/@Incoterm'), ExtractValue(r.CFDXML, '//cce20:ComercioExterior/@Incoterm'))) AS Incoterm,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//cce11:ComercioExterior/@TipoCambioUSD'), ExtractValue(r.CFDXML, '//cce20:ComercioExterior/@TipoCambioUSD'))) AS TipoCambioUSD,
           TRIM(CONCAT(ExtractValue(r.CFDXML, '//cce11:ComercioExterior/@TotalUSD'), ExtractValue(r.CFDXML, '//cce20:ComercioExterior/@TotalUSD'))) AS TotalUSD
    FROM eFact_ReceivedCFD r
    WHERE r.num_doc = pIdMaestra;
END
