-- The tables and columns that the delivery order page reads and writes.
CREATE TABLE IF NOT EXISTS shopextdata (
  ShopID INT NOT NULL PRIMARY KEY,
  CompanyCode VARCHAR(50) NOT NULL,
  WHShopCode VARCHAR(50) NOT NULL
);

CREATE TABLE IF NOT EXISTS productlevel (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  ProductLevelName VARCHAR(100) NOT NULL,
  Deleted TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS documenttemplate (
  TemplateID INT NOT NULL,
  TemplateShopID INT NOT NULL,
  TemplateName VARCHAR(100) NOT NULL,
  TemplateStatus TINYINT NOT NULL DEFAULT 1,
  DocumentTypeID INT NOT NULL,
  PRIMARY KEY (TemplateID, TemplateShopID)
);

CREATE TABLE IF NOT EXISTS documenttype (
  DocumentTypeID INT NOT NULL,
  ShopID INT NOT NULL,
  LangID INT NOT NULL,
  DocumentTypeHeader VARCHAR(20) NOT NULL,
  PRIMARY KEY (DocumentTypeID, ShopID, LangID)
);

CREATE TABLE IF NOT EXISTS document (
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  DocumentTypeID INT NOT NULL,
  DocumentStatus INT NOT NULL,
  DocumentDate DATE,
  DocumentMonth INT NOT NULL,
  DocumentYear INT NOT NULL,
  DocumentNumber INT NOT NULL,
  FromTemplateID INT,
  FromTemplateShopID INT,
  PRIMARY KEY (DocumentID, ShopID)
);

CREATE TABLE IF NOT EXISTS docdetail (
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  ProductID INT NOT NULL,
  UnitName VARCHAR(50),
  ProductAmount DECIMAL(18,4)
);

CREATE TABLE IF NOT EXISTS materials (
  MaterialID INT NOT NULL PRIMARY KEY,
  MaterialCode VARCHAR(50) NOT NULL,
  MaterialName VARCHAR(200) NOT NULL
);

CREATE TABLE IF NOT EXISTS mapping_exportrequestdocument (
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  FileName VARCHAR(100) NOT NULL,
  InsertDate DATETIME NOT NULL
);
