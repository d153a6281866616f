-- Tables and stored procedures that the data classes call, for PostgreSQL. Each procedure is a
-- function that returns its rows, named as the code spells it.

CREATE TABLE branches (
    branch_code varchar(10) PRIMARY KEY,
    branch_name varchar(100) NOT NULL
);

CREATE TABLE branch_products (
    branch_code  varchar(10) NOT NULL REFERENCES branches,
    product_code varchar(10) NOT NULL,
    product_name varchar(100) NOT NULL,
    PRIMARY KEY (branch_code, product_code)
);

CREATE TABLE bills_pay_accounts (
    account_no   varchar(20) PRIMARY KEY,
    branch_code  varchar(10) NOT NULL,
    account_name varchar(100) NOT NULL
);

-- The screen's XML carries the filter as a BranchCode element, e.g.
-- <BillsPay><BranchCode>001</BranchCode></BillsPay>.
CREATE FUNCTION BRS_sBillsPayAcc_sel(p_strxml text)
RETURNS TABLE (account_no varchar, branch_code varchar, account_name varchar)
LANGUAGE sql STABLE AS $$
    SELECT a.account_no, a.branch_code, a.account_name
    FROM bills_pay_accounts a
    WHERE a.branch_code = (xpath('//BranchCode/text()', p_strxml::xml))[1]::text
    ORDER BY a.account_no
$$;

CREATE FUNCTION SP_GetBranchDeatils()
RETURNS TABLE (branch_code varchar, branch_name varchar)
LANGUAGE sql STABLE AS $$
    SELECT b.branch_code, b.branch_name FROM branches b ORDER BY b.branch_code
$$;

CREATE FUNCTION SP_GetBranchProductDeatils()
RETURNS TABLE (branch_code varchar, branch_name varchar, product_code varchar, product_name varchar)
LANGUAGE sql STABLE AS $$
    SELECT b.branch_code, b.branch_name, p.product_code, p.product_name
    FROM branch_products p JOIN branches b ON b.branch_code = p.branch_code
    ORDER BY p.branch_code, p.product_code
$$;
