-- The framework's own tables (stand-in): book registry and users.
CREATE TABLE IF NOT EXISTS dbBooks (
  Id INT AUTO_INCREMENT PRIMARY KEY,
  BookName VARCHAR(100) NOT NULL UNIQUE,
  HeaderTable VARCHAR(100) NOT NULL,
  DetailTable VARCHAR(100) NOT NULL DEFAULT '',
  AssemblyName VARCHAR(100) NOT NULL DEFAULT ''
);
CREATE TABLE IF NOT EXISTS dbUsuarios (
  Id INT AUTO_INCREMENT PRIMARY KEY,
  Login VARCHAR(50) NOT NULL UNIQUE,
  Password VARCHAR(100) NOT NULL,
  Nombre VARCHAR(100) NOT NULL DEFAULT '',
  Iniciales VARCHAR(10) NOT NULL DEFAULT ''
);
INSERT IGNORE INTO dbUsuarios (Login, Password, Nombre, Iniciales) VALUES ('ADMIN', 'ADMIN', 'Administrador', 'ADM');
