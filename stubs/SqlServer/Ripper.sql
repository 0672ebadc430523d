-- Main database of QuanoRia (SQL Server stand-in): the tables and columns the program reads and writes.
CREATE TABLE Ripper_CigWeigher (
  CigWeigherID INTEGER PRIMARY KEY AUTOINCREMENT,
  LinkUp varchar(50) COLLATE NOCASE,
  CigCode varchar(50) COLLATE NOCASE,
  FACode varchar(50) COLLATE NOCASE,
  Berat decimal(18,2),
  Tanggal datetime,
  Grup varchar(10) COLLATE NOCASE,
  Shift varchar(10) COLLATE NOCASE,
  RTC datetime,
  ComputerName varchar(50) COLLATE NOCASE,
  PONumber varchar(50) COLLATE NOCASE,
  Resource varchar(100) COLLATE NOCASE,
  Tipe varchar(100) COLLATE NOCASE,
  CutFillterCode varchar(50) COLLATE NOCASE,
  RipperShortCode varchar(50) COLLATE NOCASE,
  ProdDesc varchar(100) COLLATE NOCASE
);
CREATE TABLE Ripper_Config (ComputerName varchar(50) COLLATE NOCASE, WeigherPort int, BeratDos int);
CREATE TABLE Ripper_Resource (ResourceID INTEGER PRIMARY KEY AUTOINCREMENT, Deskripsi varchar(100) COLLATE NOCASE);
CREATE TABLE Ripper_ItemCodeCF (ItemCodeCFID INTEGER PRIMARY KEY AUTOINCREMENT, Deskripsi varchar(100) COLLATE NOCASE);
CREATE TABLE Ripper_RejectTipe (RejectTipeID INTEGER PRIMARY KEY AUTOINCREMENT, Deskripsi varchar(100) COLLATE NOCASE, FACode varchar(50) COLLATE NOCASE);
CREATE TABLE Ripper_TipeCF (TipeCFID INTEGER PRIMARY KEY AUTOINCREMENT, Deskripsi varchar(100) COLLATE NOCASE, CF varchar(100) COLLATE NOCASE);
CREATE TABLE Ripper_DeleteHistory (HistoryID int, ModeLU int);
