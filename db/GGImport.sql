-- GGImport: the import tool's definitions (batches, imports and their tasks, lines and their columns,
-- translations, builders), one set per company.
CREATE FUNCTION concat_plus(text, text) RETURNS text AS 'select $1 || $2' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (leftarg = text, rightarg = text, function = concat_plus);
CREATE FUNCTION text_same(text) RETURNS text AS 'select $1' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (rightarg = text, function = text_same);

CREATE TABLE Batch (CompanyCode varchar(10), Code varchar(10), Label varchar(60), ArchivePath varchar(255),
  ArchiveContent smallint, Simulation smallint, Atomicity smallint, AllowAutomatic smallint, Comment varchar(255),
  CultureName varchar(20), PRIMARY KEY (CompanyCode, Code));
CREATE TABLE BatchImport (CompanyCode varchar(10), Batch_Code varchar(10), Import_Code varchar(10), NumOrder smallint);
CREATE TABLE Import (CompanyCode varchar(10), Code varchar(10), Label varchar(60), Line_Code varchar(10),
  FilePath varchar(255), FilePathType smallint, FirstLineNumber integer, LastLineNumber integer,
  StartSectionTag varchar(60), EndSectionTag varchar(60), DataOperation smallint, Comment varchar(255),
  PRIMARY KEY (CompanyCode, Code));
CREATE TABLE TaskImp (CompanyCode varchar(10), Import_Code varchar(10), TaskType smallint, StartType smallint,
  TaskValue varchar(255), NumOrder smallint);
CREATE TABLE Line (CompanyCode varchar(10), Code varchar(10), Label varchar(60), TypeImp integer,
  PRIMARY KEY (CompanyCode, Code));
CREATE TABLE ColImp (CompanyCode varchar(10), Line_Code varchar(10), RefInfo_Code smallint, Length integer,
  DefaultValue varchar(255), Translation_Code varchar(10), Builder_Code varchar(10), Visible smallint, Asked smallint,
  Reported smallint, Comment varchar(255), NumOrder smallint);
CREATE TABLE Translation (CompanyCode varchar(10), Code varchar(10), Label varchar(60), RefInfo_Code smallint,
  Comment varchar(255), PRIMARY KEY (CompanyCode, Code));
CREATE TABLE TranslationItem (CompanyCode varchar(10), Translation_Code varchar(10), Val varchar(255), ValTrans varchar(255));
CREATE TABLE Builder (CompanyCode varchar(10), Code varchar(10), Label varchar(60), Comment varchar(255),
  PRIMARY KEY (CompanyCode, Code));
CREATE TABLE BuilderItem (CompanyCode varchar(10), Builder_Code varchar(10), ItemType smallint, ConstValue varchar(255),
  CounterValue bigint, CounterStep integer, CounterFormat varchar(60), FirstPartial smallint, LastPartial smallint,
  NbPartial smallint, NumOrder smallint);
