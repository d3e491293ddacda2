# The tables of the example database.

CREATE TABLE contacts (
	oid INT,
	name NVARCHAR(100));

# One row to start with.
INSERT INTO contacts (oid, name) VALUES (1, 'Anna Berger');
