-- The rows the page tests start from: company AAA with two warehouses, BBB with one, and
-- documents dated on the first of this month and today.
DELETE FROM mapping_exportrequestdocument;
DELETE FROM docdetail;
DELETE FROM document;
DELETE FROM documenttype;
DELETE FROM documenttemplate;
DELETE FROM materials;
DELETE FROM productlevel;
DELETE FROM shopextdata;
INSERT INTO shopextdata VALUES (1,'AAA','WH1'),(2,'AAA','WH2'),(3,'BBB','WH3');
INSERT INTO productlevel VALUES (1,'North Store',0),(2,'South Store',0),(3,'East Store',0);
INSERT INTO documenttemplate VALUES (5,1,'Orders <A&B>',1,17),(6,1,'Old Order',0,17),(7,1,'Return',1,18);
INSERT INTO documenttype VALUES (17,1,1,'DO'),(17,2,1,'DO'),(17,3,1,'DX');
INSERT INTO document VALUES
  (10,1,17,2,CURDATE(),3,2031,42,5,1),
  (11,2,17,2,DATE_FORMAT(CURDATE(),'%Y-%m-01'),12,2026,7,NULL,NULL),
  (12,3,17,2,CURDATE(),12,2026,8,NULL,NULL),
  (13,1,17,1,CURDATE(),12,2026,99,NULL,NULL);
INSERT INTO materials VALUES (100,'M-100','Widget {0}'),(101,'M-101','Bolt <M6> & Nut');
INSERT INTO docdetail VALUES (10,1,100,'PCS',5),(10,1,101,'BOX',2),(11,2,101,'BOX',1),(12,3,100,'PCS',9);
