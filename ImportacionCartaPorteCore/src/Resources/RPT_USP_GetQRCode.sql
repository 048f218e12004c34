CREATE PROCEDURE USP_GetQRCode<satelite>(IN pIdMaestra INT)
BEGIN
    -- Printed format: the QR code built for the invoice before printing.
    SELECT q.QRCode, q.CadenaQR FROM <BOOKNAME> q WHERE q.IdBook = <bookid> AND q.IdDocumento = pIdMaestra;
END
