-- Database of the voucher print menu and its Trl reports (PostgreSQL).
-- start.sh loads it into a new database.

-- The reports that the print menu offers.
CREATE TABLE rptMenu (
    rptFileName  varchar(20) PRIMARY KEY,
    rptTitleName varchar(40) NOT NULL,
    rptSort      int NOT NULL
);
INSERT INTO rptMenu (rptFileName, rptTitleName, rptSort) VALUES
    ('Trl01.xls', '轉帳傳票明細表', 1),
    ('Trl02.xls', '轉帳傳票付款明細表', 2);

-- Vouchers.
CREATE TABLE acm (
    acmYear    int NOT NULL,
    acmNo      int NOT NULL,
    acmWordNum varchar(20) NOT NULL,
    PRIMARY KEY (acmYear, acmNo)
);

-- Detail rows of a voucher, each with the payment (acpPayYear, acpPayNo) it belongs to.
CREATE TABLE acd (
    acmYear      int NOT NULL,
    acmNo        int NOT NULL,
    acdSeq       int NOT NULL,
    acdSubject   varchar(40) NOT NULL,
    acdSummary   varchar(200) NOT NULL,
    acdAmount    numeric(14, 0) NOT NULL,
    acdPettyCash boolean NOT NULL DEFAULT false,
    acpPayYear   int NOT NULL DEFAULT 0,
    acpPayNo     int NOT NULL DEFAULT 0,
    acpPayee     varchar(60) NOT NULL DEFAULT '',
    PRIMARY KEY (acmYear, acmNo, acdSeq),
    FOREIGN KEY (acmYear, acmNo) REFERENCES acm
);
