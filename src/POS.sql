-- The tables that the report's libraries read
CREATE TABLE ProgramPropertyValue (ProgramTypeID INT, PropertyID INT, KeyID INT, PropertyValue VARCHAR(255), PRIMARY KEY (ProgramTypeID, PropertyID, KeyID));
CREATE TABLE Provinces (ProvinceID INT PRIMARY KEY, ProvinceName VARCHAR(100));
CREATE TABLE ProductLevel (ProductLevelID INT PRIMARY KEY, ProductLevelName VARCHAR(100));
CREATE TABLE StaffRoleInventory (StaffRoleID INT, ProductLevelID INT, PRIMARY KEY (StaffRoleID, ProductLevelID));
CREATE TABLE Staffs (StaffID INT PRIMARY KEY, StaffFirstName VARCHAR(100), StaffLastName VARCHAR(100));
CREATE TABLE CompanyProfile (ShopID INT PRIMARY KEY, CompanyName VARCHAR(200), CompanyAddress1 VARCHAR(200), CompanyAddress2 VARCHAR(200),
  CompanyCity VARCHAR(100), ProvinceID INT, CompanyZipCode VARCHAR(20), CompanyTelephone VARCHAR(50), CompanyFax VARCHAR(50), CompanyTaxID VARCHAR(50));
CREATE TABLE VendorGroup (VendorGroupID INT PRIMARY KEY, ShopID INT NOT NULL DEFAULT 0);
CREATE TABLE Vendors (VendorID INT PRIMARY KEY, VendorGroupID INT NOT NULL, VendorCode VARCHAR(50), VendorName VARCHAR(200), VendorAddress1 VARCHAR(200),
  VendorAddress2 VARCHAR(200), VendorCity VARCHAR(100), ProvinceID INT, VendorZipCode VARCHAR(20), VendorTelephone VARCHAR(50), VendorFax VARCHAR(50),
  Deleted TINYINT NOT NULL DEFAULT 0);
CREATE TABLE DocumentType (DocumentTypeID INT, LangID INT, DocumentTypeName VARCHAR(100), PRIMARY KEY (DocumentTypeID, LangID));
CREATE TABLE Document (DocumentID INT, ShopID INT, DocumentTypeID INT NOT NULL DEFAULT 0, DocumentNumber VARCHAR(50), DocumentRefNumber VARCHAR(50),
  InvoiceRef VARCHAR(50), DocumentDate DATETIME, DocumentStatus INT NOT NULL DEFAULT 0, DocumentNote VARCHAR(255), VendorID INT NOT NULL DEFAULT 0,
  VendorGroupID INT NOT NULL DEFAULT 0, TermOfPayment INT NOT NULL DEFAULT 0, CreditDay INT NOT NULL DEFAULT 0, InventoryID INT NOT NULL DEFAULT 0,
  ToInventoryID INT NOT NULL DEFAULT 0, FromInventoryID INT NOT NULL DEFAULT 0, DueDate DATETIME, InsertStaffID INT NOT NULL DEFAULT 0,
  UpdateStaffID INT NOT NULL DEFAULT 0, ApproveStaffID INT NOT NULL DEFAULT 0, CancelStaffID INT NOT NULL DEFAULT 0, InsertDate DATETIME,
  UpdateDate DATETIME, ApproveDate DATETIME, CancelDate DATETIME, PRIMARY KEY (DocumentID, ShopID));
CREATE TABLE Materials (MaterialID INT PRIMARY KEY, MaterialCode VARCHAR(50), MaterialName VARCHAR(200));
CREATE TABLE Units (UnitID INT PRIMARY KEY, UnitName VARCHAR(50));
CREATE TABLE DocDetail (DocDetailID INT, DocumentID INT, ShopID INT, MaterialID INT NOT NULL, UnitID INT NOT NULL DEFAULT 0,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0, PricePerUnit DECIMAL(18,4) NOT NULL DEFAULT 0, MaterialDiscount DECIMAL(18,4) NOT NULL DEFAULT 0,
  MaterialVATType INT NOT NULL DEFAULT 0, MaterialVAT DECIMAL(18,4) NOT NULL DEFAULT 0, PRIMARY KEY (DocDetailID, DocumentID, ShopID));
