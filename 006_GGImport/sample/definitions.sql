-- Sample definitions of GGImport for company 01 (load: psql -h 127.0.0.1 -p $SUITE_PGPORT -U postgres -f ... GGImport):
-- line SL1 reads "client code (9 digits);name", import SI1 inserts clients from 006_GGImport/sample/clients.txt
-- (a path taken from the folder the program starts in), batch SB1 runs it and may run automatically; its archive
-- (trace, summary, data report, copy of the file) goes to scratch/archive.
DELETE FROM Line WHERE CompanyCode = '01' AND Code = 'SL1';
DELETE FROM ColImp WHERE CompanyCode = '01' AND Line_Code = 'SL1';
DELETE FROM Import WHERE CompanyCode = '01' AND Code = 'SI1';
DELETE FROM Batch WHERE CompanyCode = '01' AND Code = 'SB1';
DELETE FROM BatchImport WHERE CompanyCode = '01' AND Batch_Code = 'SB1';
INSERT INTO Line VALUES ('01', 'SL1', 'Sample clients', 1);
INSERT INTO ColImp (CompanyCode, Line_Code, RefInfo_Code, Length, DefaultValue, Visible, Asked, Reported, NumOrder) VALUES
  ('01', 'SL1', 27, 9, NULL, 1, 0, 1, 1), ('01', 'SL1', 1, 0, ';', 1, 0, 0, 2), ('01', 'SL1', 28, 0, NULL, 1, 0, 1, 3);
INSERT INTO Import (CompanyCode, Code, Label, Line_Code, FilePath, FilePathType, FirstLineNumber, LastLineNumber, DataOperation)
  VALUES ('01', 'SI1', 'Sample clients', 'SL1', '006_GGImport/sample/clients.txt', 1, 1, 0, 2);
INSERT INTO Batch VALUES ('01', 'SB1', 'Sample batch', 'scratch/archive', 15, 0, 1, 1, NULL, NULL);
INSERT INTO BatchImport VALUES ('01', 'SB1', 'SI1', 1);
