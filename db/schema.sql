-- The tables of the inventory back office that the stock and cost adjustment page uses.
CREATE TABLE property (
  PropertyID INT NOT NULL PRIMARY KEY,
  AllowTranferWhenNoMaterialInStock INT NOT NULL DEFAULT 2,
  MaterialQtyFormat VARCHAR(20) NOT NULL DEFAULT '#,##0.00'
);
CREATE TABLE productlevel (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  ProductLevelName VARCHAR(100) NOT NULL
);
CREATE TABLE staffrole (
  StaffRoleID INT NOT NULL PRIMARY KEY,
  StaffRoleName VARCHAR(50) NOT NULL,
  StaffCanPODocument TINYINT NOT NULL DEFAULT 0,
  StaffCanApproveDocument TINYINT NOT NULL DEFAULT 0,
  StaffCanCancelDocument TINYINT NOT NULL DEFAULT 0
);
CREATE TABLE staffroleinventory (
  StaffRoleID INT NOT NULL,
  InventoryID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, InventoryID)
);
CREATE TABLE staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffRoleID INT NOT NULL,
  StaffFirstName VARCHAR(50) NOT NULL,
  StaffLastName VARCHAR(50) NOT NULL
);
CREATE TABLE documenttype (
  DocumentTypeID INT NOT NULL PRIMARY KEY,
  DocumentTypeName VARCHAR(100) NOT NULL,
  DocumentTypeHeader VARCHAR(10) NOT NULL
);
CREATE TABLE materials (
  MaterialID INT NOT NULL PRIMARY KEY,
  MaterialCode VARCHAR(30) NOT NULL UNIQUE,
  MaterialName VARCHAR(100) NOT NULL
);
CREATE TABLE unitlarge (
  UnitLargeID INT NOT NULL PRIMARY KEY,
  UnitLargeName VARCHAR(50) NOT NULL
);
-- Stock in a unit = base quantity x UnitLargeRatio / UnitSmallRatio; the base unit has both ratios 1.
CREATE TABLE materialunit (
  MaterialID INT NOT NULL,
  UnitLargeID INT NOT NULL,
  UnitLargeRatio DECIMAL(18,4) NOT NULL DEFAULT 1,
  UnitSmallRatio DECIMAL(18,4) NOT NULL DEFAULT 1,
  IsDefault TINYINT NOT NULL DEFAULT 0,
  DefaultPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (MaterialID, UnitLargeID)
);
-- DocumentStatus: 0 working, 1 saved, 2 approved, 99 cancelled.
CREATE TABLE document (
  DocumentID INT NOT NULL AUTO_INCREMENT,
  ShopID INT NOT NULL,
  DocumentTypeID INT NOT NULL,
  DocumentNumber VARCHAR(30),
  DocumentDate DATE NOT NULL,
  DueDate DATE NULL,
  DocumentStatus INT NOT NULL DEFAULT 0,
  InventoryID INT NOT NULL,
  ToInventoryID INT NOT NULL DEFAULT 0,
  DocumentNote VARCHAR(255),
  InvoiceRef VARCHAR(50),
  InsertStaffID INT, InsertDate DATETIME,
  UpdateStaffID INT, UpdateDate DATETIME,
  ApproveStaffID INT, ApproveDate DATETIME,
  CancelStaffID INT, CancelDate DATETIME,
  PRIMARY KEY (DocumentID, ShopID)
);
-- Lines are numbered 1..N in a document; an adjustment's two lines share AdjustLinkGroup, the first line's DocDetailID.
CREATE TABLE docdetail (
  DocDetailID INT NOT NULL,
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  ProductID INT NOT NULL,
  UnitID INT NOT NULL,
  ProductAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductPricePerUnit DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductDiscount DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductDiscountAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductNetPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductVATType INT NOT NULL DEFAULT 0,
  ExtraText1 VARCHAR(255),
  ExtraText2 VARCHAR(255),
  AdjustLinkGroup INT NOT NULL DEFAULT 0,
  PRIMARY KEY (DocumentID, ShopID, DocDetailID)
);
