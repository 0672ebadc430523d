-- FGHS database (SQL Server stand-in): the link-up, cigarette code and PO history tables QuanoRia reads.
CREATE TABLE cigcode (CP varchar(50) COLLATE NOCASE, FACode varchar(50) COLLATE NOCASE, CigCode varchar(50) COLLATE NOCASE, ProdDesc varchar(100) COLLATE NOCASE, PONumber varchar(50) COLLATE NOCASE, RTC datetime);
CREATE TABLE pohistory (CP varchar(50) COLLATE NOCASE, FACode varchar(50) COLLATE NOCASE, ProdDesc varchar(100) COLLATE NOCASE, RTC datetime);
