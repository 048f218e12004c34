-- The framework's company data book (stand-in): eFact_CompanyInfo, one document with the company's data.
CREATE TABLE IF NOT EXISTS eFact_CompanyInfo (
  num_doc INT AUTO_INCREMENT PRIMARY KEY,
  row_guid VARCHAR(40),
  RazonSocial TEXT NULL,
  RFC TEXT NULL,
  RegimenFiscal TEXT NULL,
  Calle TEXT NULL,
  NumeroExterior TEXT NULL,
  NumeroInterior TEXT NULL,
  Colonia TEXT NULL,
  Municipio TEXT NULL,
  Estado TEXT NULL,
  Pais TEXT NULL,
  CodigoPostal TEXT NULL,
  Telefono TEXT NULL,
  Email TEXT NULL
);
INSERT IGNORE INTO dbBooks (BookName, HeaderTable) VALUES ('eFact_CompanyInfo', 'eFact_CompanyInfo');
