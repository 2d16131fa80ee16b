-- Stand-in for the QQube data warehouse as the program reads it over ODBC (DSN QQubeFinancials):
-- schema QQubeUser with the company list (vd_Company) and the accounts of every company
-- (vl_Account, current column names LinkToAccountID / LinkToParentAccountID), and the catalog
-- views systable / syscolumn the program probes for the column names, matching names without
-- regard to case. Sample: two companies, one with sub-accounts and an inactive account.

CREATE VIEW systable AS
SELECT c.oid::integer AS table_id, c.relname::citext AS table_name, n.nspname::citext AS creator
FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
WHERE c.relkind IN ('r', 'v');

CREATE VIEW syscolumn AS
SELECT a.attrelid::integer AS table_id, a.attnum AS column_id, a.attname::citext AS column_name
FROM pg_attribute a
WHERE a.attnum > 0 AND NOT a.attisdropped;

CREATE SCHEMA qqubeuser;

CREATE TABLE qqubeuser.vd_company (
    linktocompanyid integer PRIMARY KEY,
    companyname varchar(100) NOT NULL
);

CREATE TABLE qqubeuser.vl_account (
    linktocompanyid integer NOT NULL REFERENCES qqubeuser.vd_company,
    linktoaccountid integer NOT NULL,
    linktoparentaccountid integer,
    accountnumber varchar(20),
    accountfullname varchar(200) NOT NULL,
    accounttype varchar(40) NOT NULL,
    accounttaxline varchar(100),
    accountisactive varchar(10) NOT NULL,
    accountbalance numeric(15, 2) NOT NULL DEFAULT 0,
    PRIMARY KEY (linktocompanyid, linktoaccountid)
);

INSERT INTO qqubeuser.vd_company VALUES (1, 'Juniper Creek Landscaping'), (2, 'Harbor Point Bakery');

INSERT INTO qqubeuser.vl_account VALUES
    (1, 101, NULL, '10200', 'Checking', 'Bank', 'B/S-Assets: Cash', 'Active', 31410.50),
    (1, 102, NULL, '11000', 'Accounts Receivable', 'Accounts Receivable', 'B/S-Assets: Accts. receivable', 'Active', 4830.00),
    (1, 103, NULL, '15000', 'Equipment', 'Fixed Asset', 'B/S-Assets: Buildings/oth. depr.', 'Active', 40000.00),
    (1, 104, NULL, '20000', 'Accounts Payable', 'Accounts Payable', 'B/S-Liabs/Eq.: Accounts payable', 'Active', -920.00),
    (1, 105, NULL, '39005', 'Owner''s Capital', 'Equity', 'B/S-Liabs/Eq.: Capital stock', 'Active', -45000.00),
    (1, 106, NULL, '40000', 'Sales', 'Income', 'Gross receipts or sales', 'Active', 0),
    (1, 107, 106, '40100', 'Sales:Landscaping', 'Income', 'Gross receipts or sales', 'Active', -13760.00),
    (1, 108, 106, '40200', 'Sales:Plants', 'Income', 'Gross receipts or sales', 'Active', -4300.00),
    (1, 109, NULL, '50000', 'Cost of Goods Sold', 'Cost of Goods Sold', 'Cost of goods sold', 'Active', 2365.00),
    (1, 110, NULL, '63000', 'Rent Expense', 'Expense', 'Rents', 'Active', 6450.00),
    (1, 111, NULL, '67000', 'Wages', 'Expense', 'Salaries and wages', 'Active', 7740.00),
    (1, 112, NULL, '69000', 'Vehicle Expense', 'Expense', 'Car and truck expenses', 'Inactive', 0),
    (1, 113, NULL, '70000', 'Interest Income', 'Other Income', 'Other income', 'Active', -145.50),
    (2, 201, NULL, '1000', 'Operating Account', 'Bank', 'B/S-Assets: Cash', 'Active', 12250.00),
    (2, 202, NULL, '1200', 'Flour and Supplies', 'Other Current Asset', 'B/S-Assets: Other current assets', 'Active', 1800.00),
    (2, 203, NULL, '3000', 'Owner Equity', 'Equity', 'B/S-Liabs/Eq.: Capital stock', 'Active', -10000.00),
    (2, 204, NULL, '4000', 'Bakery Sales', 'Income', 'Gross receipts or sales', 'Active', -9650.00),
    (2, 205, NULL, '5000', 'Ingredients', 'Cost of Goods Sold', 'Cost of goods sold', 'Active', 3100.00),
    (2, 206, NULL, '6000', 'Utilities', 'Expense', 'Utilities', 'Active', 2500.00);
