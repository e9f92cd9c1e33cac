-- GReportImport: the import tool's work database (the rows of a line's printed report).
CREATE TABLE ReportLine (NumOrder smallint, RefInfo_Code smallint, RefInfo_Label varchar(255), Translation_Code varchar(10),
  Builder_Code varchar(10), Length integer, DefaultValue varchar(255), Visible smallint, Comment varchar(255));
