-- Stand-in for a Sage 50 company database as the program reads it over ODBC: the company row
-- (CompanyName, CompanyGUID), the chart with one net change per fiscal period (balance0net ..
-- balance41net, computed from the journal rows posted to the general ledger) and the journal rows
-- (Jrnlrow). Amounts are debits positive, credits negative. Sample: a small company, fiscal year
-- from January 2026, with opening entries and four months of trading (September to December 2026).

CREATE TABLE company (
    companyname varchar(100) NOT NULL,
    companyguid varchar(40) NOT NULL,
    firstperiodstart date NOT NULL
);

CREATE TABLE chartaccount (
    glacntnumber integer PRIMARY KEY,
    accountid varchar(15) NOT NULL,
    accountdescription varchar(30) NOT NULL,
    accounttype smallint NOT NULL,
    accountisinactive smallint NOT NULL DEFAULT 0
);

CREATE TABLE jrnlrow (
    glacntnumber integer NOT NULL REFERENCES chartaccount,
    rowdate date NOT NULL,
    journal smallint NOT NULL,
    rowdescription varchar(160),
    postorder integer NOT NULL,
    amount numeric(15, 2) NOT NULL,
    includeingl smallint NOT NULL DEFAULT 1
);

-- period N is the Nth month from the company's first fiscal period
CREATE VIEW jrnlperiod AS
SELECT j.glacntnumber, j.amount,
       ((extract(year FROM j.rowdate) - extract(year FROM c.firstperiodstart)) * 12
        + extract(month FROM j.rowdate) - extract(month FROM c.firstperiodstart))::integer AS period
FROM jrnlrow j CROSS JOIN company c
WHERE j.includeingl = 1;

DO $$
BEGIN
    EXECUTE 'CREATE VIEW chart AS SELECT a.*, '
        || (SELECT string_agg(format('coalesce(sum(p.amount) FILTER (WHERE p.period = %s), 0) AS balance%snet', i, i), ', ')
            FROM generate_series(0, 41) i)
        || ' FROM chartaccount a LEFT JOIN jrnlperiod p ON p.glacntnumber = a.glacntnumber GROUP BY a.glacntnumber';
END $$;

INSERT INTO company VALUES ('Juniper Creek Landscaping', '7c1f2a9e-3b5d-4e8a-9c6b-2d4f1e0a8b73', '2026-01-01');

-- account types: 0 cash, 1 receivables, 2 inventory, 4 other current assets, 5 fixed assets,
-- 6 accumulated depreciation, 8 other assets, 10 payables, 12 other current liabilities,
-- 14 long-term liabilities, 16/18/19 equity, 21 income, 23 cost of sales, 24 expenses
INSERT INTO chartaccount VALUES
    (1, '10100', 'Cash on Hand', 0, 0),
    (2, '10200', 'Regular Checking Account', 0, 0),
    (3, '11000', 'Accounts Receivable', 1, 0),
    (4, '12000', 'Inventory', 2, 0),
    (5, '14000', 'Prepaid Expenses', 4, 0),
    (6, '15000', 'Equipment', 5, 0),
    (7, '17000', 'Accum. Depreciation-Equipment', 6, 0),
    (8, '19000', 'Deposits', 8, 0),
    (9, '20000', 'Accounts Payable', 10, 0),
    (10, '23000', 'Accrued Expenses', 12, 0),
    (11, '27000', 'Notes Payable-Noncurrent', 14, 0),
    (12, '39005', 'Owner''s Capital', 18, 0),
    (13, '39006', 'Retained Earnings', 19, 0),
    (14, '40000', 'Sales-Landscaping', 21, 0),
    (15, '40200', 'Sales-Plants', 21, 0),
    (16, '50000', 'Cost of Sales-Plants', 23, 0),
    (17, '63000', 'Rent Expense', 24, 0),
    (18, '67000', 'Wages Expense', 24, 0),
    (19, '68000', 'Utilities Expense', 24, 0),
    (20, '69000', 'Vehicle Expense-Old Truck', 24, 1);

INSERT INTO jrnlrow VALUES
    (2, '2026-01-01', 0, 'Opening balance', 1, 25000.00, 1),
    (6, '2026-01-01', 0, 'Opening balance', 1, 40000.00, 1),
    (11, '2026-01-01', 0, 'Opening balance', 1, -20000.00, 1),
    (12, '2026-01-01', 0, 'Opening balance', 1, -45000.00, 1);

-- every month from September to December 2026 the same transactions, amounts growing 5% a month
INSERT INTO jrnlrow
SELECT t.glacntnumber, make_date(2026, m, t.day), t.journal, t.descr, m * 100 + t.txn,
       round(t.amount * (1 + (m - 9) * 0.05), 2), t.includeingl
FROM generate_series(9, 12) m CROSS JOIN (VALUES
    (3, 3, 1, 'Invoice - Maple Street HOA', 1, 4200.00, 1),
    (3, 14, 1, 'Invoice - Maple Street HOA', 1, -3200.00, 1),
    (3, 15, 1, 'Invoice - Maple Street HOA', 1, -1000.00, 1),
    (11, 3, 2, 'Sales order - Maple Street HOA', 2, 900.00, 0),
    (11, 15, 2, 'Sales order - Maple Street HOA', 2, -900.00, 0),
    (6, 16, 3, 'Cost of plants sold', 3, 550.00, 1),
    (6, 4, 3, 'Cost of plants sold', 3, -550.00, 1),
    (4, 4, 4, 'Purchase - Green Valley Nursery', 4, 800.00, 1),
    (4, 9, 4, 'Purchase - Green Valley Nursery', 4, -800.00, 1),
    (2, 17, 1, 'Rent - Oak Plaza', 5, 1500.00, 1),
    (2, 2, 1, 'Rent - Oak Plaza', 5, -1500.00, 1),
    (2, 9, 12, 'Payment - Green Valley Nursery', 6, 800.00, 1),
    (2, 2, 12, 'Payment - Green Valley Nursery', 6, -800.00, 1),
    (5, 18, 15, 'Payroll', 7, 1800.00, 1),
    (5, 2, 15, 'Payroll', 7, -1800.00, 1),
    (1, 2, 20, 'Receipt - Maple Street HOA', 8, 4200.00, 1),
    (1, 3, 20, 'Receipt - Maple Street HOA', 8, -4200.00, 1),
    (2, 19, 28, 'Electric bill', 9, 240.00, 1),
    (2, 2, 28, 'Electric bill', 9, -240.00, 1)
) AS t(journal, glacntnumber, day, descr, txn, amount, includeingl);
