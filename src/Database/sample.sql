-- A few rows for the example caller.
INSERT INTO branches VALUES ('001', 'Main Street'), ('002', 'Harbour Road');
INSERT INTO branch_products VALUES ('001', 'SB', 'Savings'), ('001', 'BP', 'Bills payable'), ('002', 'BP', 'Bills payable');
INSERT INTO bills_pay_accounts VALUES ('BP-001-1', '001', 'Drafts payable'), ('BP-001-2', '001', 'Pay orders'), ('BP-002-1', '002', 'Drafts payable');
