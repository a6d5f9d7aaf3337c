-- The inventory database: the tables the page and its modules read, and the rows they start with.
-- Names come in English (NameEN, LangID 1) and Thai (NameTH, LangID 2).
SET NAMES utf8mb4;

CREATE TABLE programproperty (
  PropertyName VARCHAR(50) NOT NULL PRIMARY KEY,
  PropertyValue VARCHAR(255) NOT NULL
);
INSERT INTO programproperty VALUES
  ('HasTemplateFeature', '1'), ('HasPrefinishFeature', '1'), ('ReceiveFromPage', '0'), ('InventoryPhysicalPath', '');

CREATE TABLE inventory (
  InventoryID INT NOT NULL PRIMARY KEY,
  InventoryName VARCHAR(100) NOT NULL
);
INSERT INTO inventory VALUES (1, 'Head Office'), (2, 'Branch 1'), (3, 'Branch 2');

-- The staff behind each sign-in name (the users in web.config), with their role.
CREATE TABLE staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffRoleID INT NOT NULL,
  UserName VARCHAR(50) NOT NULL UNIQUE
);
INSERT INTO staffs VALUES (1, 1, 'staff');

CREATE TABLE staffroleinventory (
  StaffRoleID INT NOT NULL,
  InventoryID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, InventoryID)
);
INSERT INTO staffroleinventory VALUES (1, 1), (1, 2), (1, 3), (2, 2);

CREATE TABLE permissiongroup (
  PermissionGroupID INT NOT NULL PRIMARY KEY,
  GroupOrder INT NOT NULL,
  NameEN VARCHAR(100) NOT NULL,
  NameTH VARCHAR(100) NOT NULL
);
INSERT INTO permissiongroup VALUES (1, 1, 'Inventory', 'คลังสินค้า'), (24, 2, 'Reports', 'รายงาน');

CREATE TABLE permissionitem (
  PermissionItemID INT NOT NULL PRIMARY KEY,
  PermissionGroupID INT NOT NULL,
  ItemOrder INT NOT NULL,
  NameEN VARCHAR(100) NOT NULL,
  NameTH VARCHAR(100) NOT NULL,
  PermissionItemURL VARCHAR(255) NOT NULL
);
INSERT INTO permissionitem VALUES
  (15130, 1, 1, 'Transfer out', 'โอนออก', 'Inventory/TransferOutDocument.aspx?Action=1'),
  (15140, 1, 2, 'Purchase order', 'ใบสั่งซื้อ', 'Inventory/PurcahseDocument.aspx?Action=1'),
  (15001, 1, 3, 'Receive', 'รับสินค้า', 'Inventory/ReceiveFromTransfer.aspx?Action=1'),
  (15002, 1, 4, 'Request', 'ใบเบิก', 'Inventory/RequestDocument.aspx?Action=1'),
  (15003, 1, 5, 'Prepare order', 'เตรียมสินค้า', 'Inventory/PrepareOrder.aspx?Action=1'),
  (15004, 1, 6, 'Transfer', 'โอนสินค้า', 'Inventory/TransferDocument.aspx?Action=1'),
  (15007, 1, 7, 'Transfer with cost', 'โอนพร้อมต้นทุน', 'Inventory/TransferWithCostDocument.aspx?Action=1'),
  (15008, 1, 8, 'Receive with cost', 'รับพร้อมต้นทุน', 'Inventory/ReceiveFromTransferWithCostDocument.aspx?Action=1'),
  (15056, 1, 9, 'Stock count', 'ตรวจนับสินค้า', 'Inventory/StockCount.aspx?Action=1'),
  (15011, 1, 10, 'Monthly sale', 'ยอดขายรายเดือน', 'Inventory/MonthlyStock.aspx?DocumentTypeID=7'),
  (15012, 1, 11, 'Daily sale', 'ยอดขายรายวัน', 'Inventory/DailyStock.aspx?DocumentTypeID=24'),
  (15013, 1, 12, 'BOQ', 'BOQ', 'Inventory/BOQ.aspx?Action=1'),
  (15014, 1, 13, 'BOQ price', 'ราคา BOQ', 'Inventory/BOQPrice.aspx?Action=1'),
  (15020, 1, 14, 'Material', 'วัตถุดิบ', 'Inventory/Material.aspx?Action=1'),
  (15097, 24, 1, 'Stock card', 'สต็อกการ์ด', 'Report/StockCard.aspx?Action=1'),
  (15098, 24, 2, 'Stock balance', 'สินค้าคงเหลือ', 'Report/StockBalance.aspx?Action=1'),
  (15005, 24, 3, 'Report template', 'แม่แบบรายงาน', 'Report/ReportTemplate.aspx?Action=1'),
  (15006, 24, 4, 'Purchase template', 'แม่แบบใบสั่งซื้อ', 'Inventory/PurchaseTemplate.aspx?Action=1'),
  (15099, 24, 5, 'Vendor report', 'รายงานผู้จำหน่าย', 'Report/Vendor.aspx?Action=1');

CREATE TABLE staffrolepermission (
  StaffRoleID INT NOT NULL,
  PermissionItemID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, PermissionItemID)
);
INSERT INTO staffrolepermission SELECT 1, PermissionItemID FROM permissionitem WHERE PermissionItemID <> 15099;
INSERT INTO staffrolepermission VALUES (2, 15020), (2, 15097), (2, 15099);

-- Documents and document batches a staff member has open.
CREATE TABLE staffaccessdocument (
  StaffID INT NOT NULL,
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL
);
CREATE TABLE staffaccessdocumentbatch (
  StaffID INT NOT NULL,
  DocumentBatchID INT NOT NULL,
  ShopID INT NOT NULL
);

CREATE TABLE documenttype (
  DocumentTypeID INT NOT NULL PRIMARY KEY,
  NameEN VARCHAR(100) NOT NULL,
  NameTH VARCHAR(100) NOT NULL
);
INSERT INTO documenttype VALUES
  (1, 'Purchase order', 'ใบสั่งซื้อ'), (2, 'Receive from purchase order', 'รับสินค้าจากใบสั่งซื้อ'),
  (3, 'Transfer', 'โอนสินค้า'), (4, 'Receive order', 'รับสินค้าจากการสั่ง'), (6, 'Transfer out', 'โอนออก'),
  (7, 'Monthly sale', 'ยอดขายรายเดือน'), (12, 'Prefinish', 'สินค้ากึ่งสำเร็จรูป'), (17, 'Request', 'ใบเบิก'),
  (24, 'Daily sale', 'ยอดขายรายวัน'), (25, 'Receive from transfer', 'รับสินค้าจากการโอน'),
  (30, 'Weekly sale', 'ยอดขายรายสัปดาห์'), (46, 'Transfer with cost', 'โอนพร้อมต้นทุน'),
  (47, 'Receive transfer with cost', 'รับโอนพร้อมต้นทุน'), (55, 'Transfer moving channel', 'โอนย้ายช่องทาง'),
  (63, 'Purchase request', 'ใบขอซื้อ'), (101, 'Add stock', 'เพิ่มสินค้า'), (102, 'Reduce stock', 'ลดสินค้า'),
  (502, 'Pending request', 'ใบเบิกรอโอน'), (503, 'Transfer pending', 'โอนรอดำเนินการ'),
  (506, 'POS request', 'ใบเบิกจากหน้าร้าน'), (507, 'Transfer to POS', 'โอนไปหน้าร้าน'),
  (1000, 'Prepare order', 'เตรียมสินค้า'), (1001, 'Receive prepared order', 'รับสินค้าที่เตรียม'),
  (1002, 'Prepare order request', 'ใบเบิกเตรียมสินค้า');

-- The property of each add/reduce document type (101 to 199); missing rows are added on load.
CREATE TABLE documenttypeproperty (
  DocumentTypeID INT NOT NULL PRIMARY KEY,
  PropertyValue INT NOT NULL DEFAULT 0
);

CREATE TABLE transfergroup (
  TransferGroupID INT NOT NULL PRIMARY KEY,
  RequestDocumentTypeID INT NOT NULL,
  ReceiveDocumentTypeID INT NOT NULL,
  ReceiveOrderDocumentTypeID INT NOT NULL,
  TransferDocumentTypeID INT NOT NULL
);
INSERT INTO transfergroup VALUES (1, 17, 25, 4, 3), (2, 1002, 1001, 1001, 1000);

CREATE TABLE vendor (
  VendorID INT NOT NULL PRIMARY KEY,
  VendorName VARCHAR(100) NOT NULL
);

-- InventoryID: the inventory the batch is for (where a transfer batch goes). Status 1: not approved, 2: approved.
CREATE TABLE documentbatch (
  DocumentBatchID INT NOT NULL,
  ShopID INT NOT NULL,
  BatchTypeID INT NOT NULL,
  InventoryID INT NOT NULL,
  BatchNumber VARCHAR(50) NOT NULL,
  BatchDate DATE NOT NULL,
  BatchStatus INT NOT NULL,
  BatchNote VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (DocumentBatchID, ShopID)
);

-- ShopID: the inventory the document belongs to; ToInventoryID: where it is sent.
-- DocumentStatus 1: not approved, 2: approved; ReceiveStatus 0: not yet received, 1: received.
CREATE TABLE document (
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  DocumentTypeID INT NOT NULL,
  DocumentNumber VARCHAR(50) NOT NULL,
  DocumentDate DATE NOT NULL,
  DocumentStatus INT NOT NULL,
  ReceiveStatus INT NOT NULL DEFAULT 0,
  ToInventoryID INT NOT NULL DEFAULT 0,
  VendorID INT NOT NULL DEFAULT 0,
  InvoiceRef VARCHAR(50) NOT NULL DEFAULT '',
  DocumentNote VARCHAR(255) NOT NULL DEFAULT '',
  ApproveDateTime DATETIME NULL,
  DocumentBatchID INT NOT NULL DEFAULT 0,
  DocumentBatchShopID INT NOT NULL DEFAULT 0,
  DocumentHeader INT NOT NULL DEFAULT 0,
  PRIMARY KEY (DocumentID, ShopID)
);
