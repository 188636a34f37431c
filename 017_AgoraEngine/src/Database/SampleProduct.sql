-- A small sample product: its data tables, beside the server tables in the database of the primary
-- ("Vision") connection, whose definition the engine reads from the catalogue.
CREATE TABLE IF NOT EXISTS SA_CUSTOMER (
  CUST_CODE VARCHAR(10) NOT NULL PRIMARY KEY,
  CUST_NAME VARCHAR(60) NOT NULL DEFAULT '',
  REGION VARCHAR(10) NOT NULL DEFAULT '',
  BALANCE DECIMAL(18,2) NOT NULL DEFAULT 0
);
DELETE FROM SA_CUSTOMER;
INSERT INTO SA_CUSTOMER VALUES ('C001', 'Alder Trading', 'NORTH', 1250.50);
INSERT INTO SA_CUSTOMER VALUES ('C002', 'Birch Supplies', 'SOUTH', 310.00);
INSERT INTO SA_CUSTOMER VALUES ('C003', 'Cedar Works', 'NORTH', 0.00);
