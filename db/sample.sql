-- Sample data for trying the site and for its tests: inventories, roles, staff, materials and approved transfers into inventory 2.
INSERT INTO inventory VALUES (1, 'Head office store'), (2, 'Branch store');
INSERT INTO staffrole VALUES (1, 'Manager', 1, 1, 1), (2, 'Clerk', 1, 0, 0);
INSERT INTO staffs VALUES (1, 'Somchai', 'Manager', 1, 2), (2, 'Suda', 'Clerk', 2, 2);
INSERT INTO unit VALUES (1, 'Piece'), (2, 'Box'), (3, 'Kg');
INSERT INTO materials VALUES (1, 'M001', 'Coffee beans', 2, 1), (2, 'M002', 'Sugar', 0, 2), (3, 'M003', 'Paper cups', 1, 1);
INSERT INTO materialunit VALUES (1, 3, 350, 1), (2, 3, 28, 1), (3, 1, 1.5, 0), (3, 2, 120, 1);
INSERT INTO document (DocumentID, ShopID, DocumentTypeID, DocumentNumber, DocumentStatus, DocumentDate, FromInventoryID, ToInventoryID, InsertStaffID, ApproveStaffID) VALUES
  (1, 1, 3, 'TR2612-0001', 2, '2026-12-01', 1, 2, 1, 1),
  (2, 1, 3, 'TR2612-0002', 2, '2026-12-02', 1, 2, 1, 1),
  (3, 1, 3, 'TR2612-0003', 1, '2026-12-03', 1, 2, 1, 0);
INSERT INTO docdetail (DocumentID, ShopID, MaterialID, UnitID, Amount, PricePerUnit, MaterialNetPrice, MaterialVAT, MaterialVATType) VALUES
  (1, 1, 1, 3, 2, 350, 700, 49, 2), (1, 1, 2, 3, 10, 28, 280, 0, 0),
  (2, 1, 3, 2, 5, 120, 600, 0, 1),
  (3, 1, 2, 3, 1, 28, 28, 0, 0);
