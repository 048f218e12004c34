CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_Maestra(IN pIdMaestra INT)
BEGIN
    -- Printed format: the invoice of the module's master table.
    SELECT m.num_doc AS IdMaestra, m.UUIDSAT AS UUID, m.FECHASAT AS Fecha, m.SERIESAT AS Serie, m.FOLIOSAT AS Folio,
           m.RFCEMISORSAT AS RfcEmisor, m.NOMBREEMISORSAT AS NombreEmisor, m.RFCRECEPTORSAT AS RfcReceptor,
           m.NOMBRERECEPTORSAT AS NombreReceptor, m.TOTALSAT AS Total, m.MONEDASAT AS Moneda, m.TIPOCOMPROBANTESAT AS TipoComprobante
    FROM <BOOKNAME> m
    WHERE m.num_doc = pIdMaestra;
END
