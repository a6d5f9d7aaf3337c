-- Test data, loaded after src/App_Data/schema.sql. Inventory 1 is the one the tests open.
INSERT INTO vendor VALUES (1, 'Fresh Foods');

INSERT INTO staffaccessdocument VALUES (1, 1, 1), (2, 2, 1);
INSERT INTO staffaccessdocumentbatch VALUES (1, 1, 1), (2, 2, 1);

-- (DocumentBatchID, ShopID, BatchTypeID, InventoryID, BatchNumber, BatchDate, BatchStatus, BatchNote)
INSERT INTO documentbatch VALUES
  (1, 1, 3, 2, 'TB-001', '2026-12-01', 1, 'first transfer batch'),
  (5, 1, 3, 3, 'TB-005', '2026-12-02', 1, ''),
  (2, 1, 17, 1, 'RB-002', '2026-12-02', 1, ''),
  (3, 1, 3, 2, 'TB-003', '2026-12-02', 2, 'approved'),
  (4, 2, 3, 1, 'TB-004', '2026-12-02', 1, 'other inventory');

INSERT INTO document (DocumentID, ShopID, DocumentTypeID, DocumentNumber, DocumentDate, DocumentStatus, ReceiveStatus,
                      ToInventoryID, VendorID, InvoiceRef, DocumentNote, ApproveDateTime, DocumentBatchID, DocumentBatchShopID, DocumentHeader) VALUES
  -- not approved at inventory 1
  (1, 1, 1, 'PO-001', '2026-12-03', 1, 0, 0, 1, 'INV-1', 'first <i>order</i>', NULL, 0, 0, 0),
  (2, 1, 1, 'PO-002', '2026-12-04', 1, 0, 0, 1, '', '', NULL, 0, 0, 1),
  (3, 1, 3, 'TR-003', '2026-12-05', 1, 0, 2, 0, '', '', NULL, 0, 0, 0),
  (4, 1, 3, 'TR-004', '2026-12-05', 1, 0, 3, 0, '', '', NULL, 1, 1, 0),
  (5, 1, 25, 'RT-005', '2026-12-05', 1, 0, 0, 0, '', '', NULL, 0, 0, 0),
  (6, 1, 101, 'AD-006', '2026-12-05', 1, 0, 0, 0, '', '', NULL, 0, 0, 0),
  (7, 1, 1002, 'PR-007', '2026-12-05', 1, 0, 0, 0, '', '', NULL, 0, 0, 0),
  (8, 1, 3, 'TR-008', '2026-12-05', 2, 0, 3, 0, '', 'approved', '2026-12-05 09:00:00', 0, 0, 0),
  (9, 2, 3, 'TR-009', '2026-12-05', 1, 0, 1, 0, '', 'other inventory', NULL, 0, 0, 0),
  -- sent to inventory 1
  (10, 2, 3, 'TR-010', '2026-12-06', 2, 0, 1, 0, 'REF-10', 'from branch 1', '2026-12-06 10:30:00', 0, 0, 0),
  (11, 3, 46, 'TC-011', '2026-12-07', 2, 0, 1, 0, '', '', '2026-12-07 08:00:00', 0, 0, 0),
  (12, 2, 3, 'TR-012', '2026-12-07', 2, 1, 1, 0, '', 'received', '2026-12-07 08:00:00', 0, 0, 0),
  (13, 2, 3, 'TR-013', '2026-12-07', 2, 0, 3, 0, '', 'to branch 2', '2026-12-07 08:00:00', 0, 0, 0),
  (14, 3, 47, 'RC-014', '2026-12-07', 2, 0, 1, 0, '', '', '2026-12-07 08:00:00', 0, 0, 0),
  -- purchase orders approved
  (20, 1, 1, 'PO-020', '2026-12-08', 2, 0, 0, 1, 'INV-20', '', '2026-12-08 11:00:00', 0, 0, 0),
  (21, 2, 1, 'PO-021', '2026-12-09', 2, 0, 0, 1, '', '', '2026-12-09 11:00:00', 0, 0, 1),
  (22, 1, 1, 'PO-022', '2026-12-09', 2, 1, 0, 1, '', 'received', '2026-12-09 11:00:00', 0, 0, 0);
