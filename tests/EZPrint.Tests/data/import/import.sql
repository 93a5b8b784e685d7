-- Another data file to import: a department renamed (2), a new one (3), a template replaced
-- by its key, a new one, and one whose picture is missing from the bgimages folder beside it.
CREATE TABLE departments (indx INT PRIMARY KEY, deptname TEXT);
CREATE TABLE products (product TEXT PRIMARY KEY, department INT, bgimage TEXT, labelrows SMALLINT,
  labelcols SMALLINT, labelwidth DOUBLE, labelheight DOUBLE, stockwidth DOUBLE, stockheight DOUBLE,
  leftmargin DOUBLE, topmargin DOUBLE, landscape BIT, descr TEXT, md5sum TEXT);
INSERT INTO departments VALUES (2, 'Shipping and receiving');
INSERT INTO departments VALUES (3, 'Pharmacy');
INSERT INTO products VALUES ('Address label', 2, 'address2.jpg', 10, 3, 2.5, 1, 8.5, 11, 0.5, 0.5, 0, 'Grey address labels', '');
INSERT INTO products VALUES ('Pill label', 3, 'pill.jpg', 5, 4, 2, 1, 8.5, 11, 0.25, 0.5, 0, 'Pill bottle labels', '');
INSERT INTO products VALUES ('Missing tag', 3, 'missing.jpg', 1, 1, 2, 1, 2, 1, 0, 0, 0, 'Its picture is missing', '');
