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
-- Periods of the sample product: its calendar (current period 2024/006, twelve a year) and ledger
-- entries posted in periods (YYYYPPP), for the period filters of the query core.
DELETE FROM lasAG_CatPeriods WHERE ProductCode = 'Vision';
INSERT INTO lasAG_CatPeriods VALUES ('Vision', 2024006, 12, 0);
CREATE TABLE IF NOT EXISTS SA_LEDGER (
  ENTRY_NO INT NOT NULL PRIMARY KEY,
  CUST_CODE VARCHAR(10) NOT NULL,
  PERIOD INT NOT NULL,
  AMOUNT DECIMAL(18,2) NOT NULL DEFAULT 0
);
DELETE FROM SA_LEDGER;
INSERT INTO SA_LEDGER VALUES (1, 'C001', 2024004, 100.00);
INSERT INTO SA_LEDGER VALUES (2, 'C001', 2024005, 200.00);
INSERT INTO SA_LEDGER VALUES (3, 'C002', 2024005, 50.00);
INSERT INTO SA_LEDGER VALUES (4, 'C002', 2024006, 75.00);
INSERT INTO SA_LEDGER VALUES (5, 'C003', 2023012, 10.00);
