-- The tables and columns that the SQL of ClsWebInventory reads and writes. Ids and flags are INT
-- (MySql.Data reads TINYINT(1) as Boolean); the working tables of stock cards and stock counts
-- are made at run time by Documents.

CREATE TABLE IF NOT EXISTS companyprofile (
  CompanyID INT NOT NULL PRIMARY KEY,
  CompanyName VARCHAR(255),
  AccountingCode VARCHAR(50),
  CompanyAddress1 VARCHAR(255),
  CompanyAddress2 VARCHAR(255),
  CompanyCity VARCHAR(100),
  CompanyProvince INT,
  CompanyZipCode VARCHAR(20),
  CompanyTelephone VARCHAR(50),
  CompanyFax VARCHAR(50),
  CompanyTaxID VARCHAR(50),
  DeliveryName VARCHAR(255),
  DeliveryAddress1 VARCHAR(255),
  DeliveryAddress2 VARCHAR(255),
  DeliveryCity VARCHAR(100),
  DeliveryProvince INT,
  DeliveryZipCode VARCHAR(20),
  DeliveryTelephone VARCHAR(50),
  DeliveryFax VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS provinces (
  ProvinceID INT NOT NULL,
  LangID INT NOT NULL,
  ProvinceName VARCHAR(100),
  PRIMARY KEY (ProvinceID, LangID)
);

CREATE TABLE IF NOT EXISTS AccountData (
  AccountID INT NOT NULL PRIMARY KEY,
  AccountCode VARCHAR(50),
  AccountName VARCHAR(255),
  AccountAddress1 VARCHAR(255),
  AccountAddress2 VARCHAR(255),
  AccountCity VARCHAR(100),
  AccountProvince INT,
  AccountZipCode VARCHAR(20),
  AccountTelephone VARCHAR(50),
  AccountFax VARCHAR(50),
  AccountTaxID VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffRoleID INT NOT NULL,
  StaffCode VARCHAR(50),
  StaffFirstName VARCHAR(100),
  StaffLastName VARCHAR(100)
);

CREATE TABLE IF NOT EXISTS vendors (
  VendorID INT NOT NULL PRIMARY KEY,
  ShopID INT NOT NULL,
  VendorGroupID INT NOT NULL DEFAULT 0,
  VendorCode VARCHAR(50),
  VendorName VARCHAR(255),
  VendorFirstName VARCHAR(100),
  VendorLastName VARCHAR(100),
  VendorAddress1 VARCHAR(255),
  VendorAddress2 VARCHAR(255),
  VendorCity VARCHAR(100),
  VendorProvince INT,
  VendorZipCode VARCHAR(20),
  VendorTelephone VARCHAR(50),
  VendorMobile VARCHAR(50),
  VendorFax VARCHAR(50),
  VendorEmail VARCHAR(100),
  VendorTermOfPayment INT NOT NULL DEFAULT 0,
  VendorCreditDay INT
);

CREATE TABLE IF NOT EXISTS ProductLevel (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  ProductLevelCode VARCHAR(50),
  ProductLevelName VARCHAR(255),
  IsInv INT NOT NULL DEFAULT 0,
  MasterShop INT NOT NULL DEFAULT 0,
  MasterShopLink INT NOT NULL DEFAULT 0,
  DatabaseName VARCHAR(100),
  IPAddress VARCHAR(100),
  Deleted INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS inventoryview (
  InventoryID INT NOT NULL,
  InventoryName VARCHAR(255),
  ViewFromProductLevelID INT NOT NULL,
  PRIMARY KEY (InventoryID, ViewFromProductLevelID)
);

CREATE TABLE IF NOT EXISTS staffroleaccessinventory (
  StaffRoleID INT NOT NULL,
  ProductLevelID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, ProductLevelID)
);

CREATE TABLE IF NOT EXISTS staffroleviewinventory (
  StaffRoleID INT NOT NULL,
  ProductLevelID INT NOT NULL,
  ViewType INT NOT NULL,
  PRIMARY KEY (StaffRoleID, ProductLevelID, ViewType)
);

CREATE TABLE IF NOT EXISTS property (
  HeadOrBranch INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS ProgramPropertyValue (
  ProgramTypeID INT NOT NULL,
  PropertyID INT NOT NULL,
  KeyID INT NOT NULL,
  PropertyValue INT NOT NULL DEFAULT 0,
  PropertyTextValue VARCHAR(255),
  PRIMARY KEY (ProgramTypeID, PropertyID, KeyID)
);

CREATE TABLE IF NOT EXISTS DocumentType (
  DocumentTypeID INT NOT NULL,
  LangID INT NOT NULL,
  ShopID INT NOT NULL,
  DocumentTypeName VARCHAR(100),
  MovementInStock INT NOT NULL DEFAULT 0,
  IsAddReduceDoc INT NOT NULL DEFAULT 0,
  Deleted INT NOT NULL DEFAULT 0,
  PRIMARY KEY (DocumentTypeID, LangID, ShopID)
);

CREATE TABLE IF NOT EXISTS DocumentTypeProperty (
  DocumentTypeID INT NOT NULL PRIMARY KEY,
  ComeFromDocumentTypeID INT,
  Description VARCHAR(255),
  RequestOnlineMode INT
);

CREATE TABLE IF NOT EXISTS DocumentTemplateSetting (
  DocumentTypeID INT NOT NULL PRIMARY KEY,
  RemoveZeroAmount INT NOT NULL DEFAULT 0,
  UsePrice INT NOT NULL,
  UseQuantity INT NOT NULL,
  MaxLenTemplateCode INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS documenttemplatedetail (
  TemplateID INT NOT NULL,
  TemplateShopID INT NOT NULL,
  TemplateDetailID INT NOT NULL,
  TemplateOrdering INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TemplateID, TemplateShopID, TemplateDetailID)
);

CREATE TABLE IF NOT EXISTS documenttypegroup (
  DocumentTypeGroupID INT NOT NULL PRIMARY KEY,
  GroupName VARCHAR(100),
  Ordering INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS DocumentStockCountRequestSetting (
  StockRequestID INT NOT NULL PRIMARY KEY,
  StockRequestName VARCHAR(100),
  StockDocumentTypeID INT NOT NULL,
  RequestDocumentTypeID INT NOT NULL
);

CREATE TABLE IF NOT EXISTS document (
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  DocumentTypeID INT NOT NULL,
  DocumentYear INT,
  DocumentMonth INT,
  DocumentNumber INT,
  DocumentDate DATE,
  DocumentStatus INT,
  ProductLevelID INT,
  InputBy INT,
  UpdateBy INT,
  InsertDate DATETIME,
  UpdateDate DATETIME,
  CurrentAccessStaff INT NOT NULL DEFAULT 0,
  PRIMARY KEY (DocumentID, ShopID)
);

CREATE TABLE IF NOT EXISTS docdetail (
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  ProductID INT NOT NULL,
  UnitSmallAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductNetPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductTax DECIMAL(18,4) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS documentbatch (
  DocumentBatchID INT NOT NULL,
  ShopID INT NOT NULL,
  CurrentAccessStaff INT NOT NULL DEFAULT 0,
  PRIMARY KEY (DocumentBatchID, ShopID)
);

CREATE TABLE IF NOT EXISTS MaxDocumentID (
  MaxDocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  IsDocumentOrBatch INT NOT NULL,
  PRIMARY KEY (ShopID, IsDocumentOrBatch)
);

CREATE TABLE IF NOT EXISTS materials (
  MaterialID INT NOT NULL PRIMARY KEY,
  MaterialCode VARCHAR(100),
  Deleted INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS stockcountmaterial (
  StockCountTypeID INT NOT NULL,
  ProductLevelID INT NOT NULL,
  ShopID INT NOT NULL,
  MaterialID INT NOT NULL
);

CREATE TABLE IF NOT EXISTS permissiongroup (
  PermissionGroupID INT NOT NULL PRIMARY KEY,
  PermissionCategoryID INT NOT NULL,
  PermissionGroupOrder INT NOT NULL DEFAULT 0,
  Deleted INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS permissiongroupname (
  PermissionGroupID INT NOT NULL,
  LangID INT NOT NULL,
  PermissionGroupName VARCHAR(100),
  PRIMARY KEY (PermissionGroupID, LangID)
);

CREATE TABLE IF NOT EXISTS permissionitem (
  PermissionItemID INT NOT NULL PRIMARY KEY,
  PermissionGroupID INT NOT NULL,
  PermissionItemIDParent INT NOT NULL DEFAULT 0,
  PermissionItemURL VARCHAR(255),
  PermissionItemOrder INT NOT NULL DEFAULT 0,
  Deleted INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS permissionitemname (
  PermissionItemID INT NOT NULL,
  LangID INT NOT NULL,
  PermissionItemName VARCHAR(100),
  PRIMARY KEY (PermissionItemID, LangID)
);

CREATE TABLE IF NOT EXISTS staffpermission (
  StaffRoleID INT NOT NULL,
  PermissionItemID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, PermissionItemID)
);
