-- MySQL schema of the material database (MySQL_DB_Material in Einst.ini): the tables and columns
-- that the material export reads.

CREATE TABLE IF NOT EXISTS Artikel (
  IdentNr VARCHAR(50) NOT NULL PRIMARY KEY,
  LfKennz VARCHAR(20),
  ArtikelNr VARCHAR(50),
  Matchcode VARCHAR(50),
  Posart VARCHAR(10),
  Kurztext1 VARCHAR(100),
  Kurztext2 VARCHAR(100),
  Langtext TEXT,
  ME VARCHAR(10),
  EAN VARCHAR(20),
  VPE DOUBLE,
  EK DOUBLE,
  Aufschlag DOUBLE,
  VK2 DOUBLE,
  FormelID INT
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS Langtexte (
  LfKennz VARCHAR(20),
  LangtextNr VARCHAR(20),
  Langtext TEXT
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS ArtikelTree (
  ID INT NOT NULL PRIMARY KEY,
  ParentID INT,
  Text VARCHAR(255)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS ArtikelTreeArtikel (
  NodeID INT,
  IdentNr VARCHAR(50)
) DEFAULT CHARSET=utf8mb4;
