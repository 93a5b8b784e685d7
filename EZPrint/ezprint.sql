-- The program's data file ezprint.mdb, made from this text by the build (sqlite3).
-- Sizes are in inches; md5sum is the md5 of the background in bgimages, as md5sum() writes it.
CREATE TABLE departments (indx INT PRIMARY KEY, deptname TEXT);
CREATE TABLE products (product TEXT PRIMARY KEY, department INT, bgimage TEXT, labelrows SMALLINT,
  labelcols SMALLINT, labelwidth DOUBLE, labelheight DOUBLE, stockwidth DOUBLE, stockheight DOUBLE,
  leftmargin DOUBLE, topmargin DOUBLE, landscape BIT, descr TEXT, md5sum TEXT);
INSERT INTO departments VALUES (1, 'Grocery');
INSERT INTO departments VALUES (2, 'Shipping');
INSERT INTO products VALUES ('Shelf tag', 1, 'shelftag.jpg', 4, 2, 4, 2.5, 8.5, 11, 0.25, 0.5, 0, 'Shelf tags, 8 to a letter sheet', 'F29862F2D82059FD56D53AB6B32D1574');
INSERT INTO products VALUES ('Price card', 1, 'pricecard.jpg', 2, 2, 3, 2, 6, 4, 0, 0, 1, 'Price cards, 4 to a 6 x 4 card', '7DB38D6CCF30EDCE61615A9DC3551589');
INSERT INTO products VALUES ('Shipping label 4x6', 2, 'shipping4x6.jpg', 1, 1, 4, 6, 4, 6, 0, 0, 0, 'One 4 x 6 shipping label', 'F8A05D10CC1B80E795C32467790F63A9');
INSERT INTO products VALUES ('Address label', 2, 'address.jpg', 10, 3, 2.5, 1, 8.5, 11, 0.5, 0.5, 0, 'Address labels, 30 to a letter sheet', 'A638277BCB286643AC3854B6BBA69803');
