-- Sample data: two inventories, a manager (all rights) and a clerk (create only), three materials with two units
-- each, an approved opening receipt giving them stock and cost, and one approved request document (type 17).
INSERT INTO property VALUES (1, 2, '#,##0.00');
INSERT INTO productlevel VALUES (1, 'Main Store'), (2, 'Kitchen');
INSERT INTO staffrole VALUES (1, 'Manager', 1, 1, 1), (2, 'Clerk', 1, 0, 0);
INSERT INTO staffroleinventory VALUES (1, 1), (1, 2), (2, 1), (2, 2);
INSERT INTO staffs VALUES (1, 1, 'Somchai', 'Manager'), (2, 2, 'Suda', 'Clerk');
INSERT INTO documenttype VALUES (1, 'Receive Document', 'RC'), (17, 'Request Document', 'RQ'), (50, 'Adjust Stock and Cost Document', 'AJ');
INSERT INTO materials VALUES (1, 'M001', 'Flour'), (2, 'M002', 'Cooking Oil'), (3, 'M003', 'Egg');
INSERT INTO unitlarge VALUES (1, 'Kg'), (2, 'Bag 25 Kg'), (3, 'Litre'), (4, 'Can 5 L'), (5, 'Piece'), (6, 'Tray 30 Pcs');
INSERT INTO materialunit VALUES (1, 1, 1, 1, 1, 20), (1, 2, 1, 25, 0, 500), (2, 3, 1, 1, 1, 60), (2, 4, 1, 5, 0, 300),
  (3, 5, 1, 1, 1, 4), (3, 6, 1, 30, 0, 120);
INSERT INTO document (DocumentID, ShopID, DocumentTypeID, DocumentNumber, DocumentDate, DocumentStatus, InventoryID, ToInventoryID, DocumentNote, InsertStaffID, InsertDate, ApproveStaffID, ApproveDate)
  VALUES (1, 1, 1, 'RC000001', '2026-01-02', 2, 1, 0, 'Opening stock', 1, '2026-01-02 09:00:00', 1, '2026-01-02 09:00:00'),
         (2, 1, 17, 'RQ000002', '2026-01-05', 2, 1, 2, 'Kitchen request', 1, '2026-01-05 09:00:00', 1, '2026-01-05 09:00:00');
INSERT INTO docdetail (DocDetailID, DocumentID, ShopID, ProductID, UnitID, ProductAmount, ProductPricePerUnit, ProductNetPrice)
  VALUES (1, 1, 1, 1, 1, 250, 20, 5000), (2, 1, 1, 2, 3, 40, 60, 2400), (3, 1, 1, 3, 5, 300, 4, 1200);
