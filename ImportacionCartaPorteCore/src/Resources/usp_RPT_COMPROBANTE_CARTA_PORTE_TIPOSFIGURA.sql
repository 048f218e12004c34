CREATE PROCEDURE usp_RPT_COMPROBANTE_CARTA_PORTE_<SISTEMA>_TIPOSFIGURA(IN pIdMaestra INT)
BEGIN
    -- Printed format: the transport figures (operators, owners, lessees, notified parties).
    SELECT 'Operador' AS TipoFigura, o.RFC, o.Nombre, o.NumLicencia, o.NumRegIdTrib, o.ResidenciaFiscal, o.Estado, o.Pais, o.CodigoPostal
    FROM CartaPorteOperador<SISTEMA> o WHERE o.ComprobanteId = pIdMaestra
    UNION ALL
    SELECT 'Propietario', p.RFC, p.Nombre, NULL, p.NumRegIdTrib, p.ResidenciaFiscal, p.Estado, p.Pais, p.CodigoPostal
    FROM CartaPortePropietario<SISTEMA> p WHERE p.ComprobanteId = pIdMaestra
    UNION ALL
    SELECT 'Arrendatario', a.RFC, a.Nombre, NULL, a.NumRegIdTrib, a.ResidenciaFiscal, a.Estado, a.Pais, a.CodigoPostal
    FROM CartaPorteArrendatario<SISTEMA> a WHERE a.ComprobanteId = pIdMaestra
    UNION ALL
    SELECT 'Notificado', n.RFC, n.Nombre, NULL, n.NumRegIdTrib, n.ResidenciaFiscal, n.Estado, n.Pais, n.CodigoPostal
    FROM CartaPorteNotificado<SISTEMA> n WHERE n.ComprobanteId = pIdMaestra;
END
