-- G7: the business database behind GData, GSDControl, GGCLient and GSale.
CREATE FUNCTION concat_plus(text, text) RETURNS text AS 'select $1 || $2' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (leftarg = text, rightarg = text, function = concat_plus);
CREATE FUNCTION text_same(text) RETURNS text AS 'select $1' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (rightarg = text, function = text_same);

-- Access-control settings (GSDControl): one row of common settings, and each company's DAZ server.
CREATE TABLE SDCommonConfig (RegionId integer, SqlLogin varchar(60), SqlPassword varchar(60), UseOcc smallint, WithoutDCID smallint,
  ReadOnlyModeForCoder smallint, UseBarCode smallint, MoreInfoPhotoControl varchar(10), QRCodePF4 smallint, BCRow integer, BCColumn integer, BCStyle integer);
INSERT INTO SDCommonConfig VALUES (0, 'postgres', '', 0, 0, 0, 1, 'PH', 1, 40, 2, 0);
CREATE TABLE SDSkiCompany (CompanyCode varchar(10) PRIMARY KEY, DAZServer varchar(60), DAZDatabase varchar(60));
INSERT INTO SDSkiCompany VALUES ('01', '127.0.0.1', 'SD370');

-- HS2 access control (GSDControl.GACHS2G7Config, GACHS2G7Data): each company's HS2 company id, business day change
-- and HS2 server, and the cash-desk codes (per category, "*" for all) whose tickets HS2 controls.
CREATE TABLE ACHS2Config (CompanyCode varchar(10) PRIMARY KEY, HS2CompanyID integer, DayChange time, ServerAddress varchar(60), ServerPort integer);
INSERT INTO ACHS2Config VALUES ('01', 7, '04:00', '127.0.0.1', 47352);
CREATE TABLE ACHS2G7Data (CompanyCode varchar(10), G7Category varchar(60), G7Code varchar(20));
INSERT INTO ACHS2G7Data VALUES ('01', 'Product_Category', 'SK'), ('01', 'Product_Category', 'PT'), ('01', 'Product_Category', 'TT'),
  ('01', 'Price_Group', '*'), ('01', 'B2B_Customer', '*'), ('01', 'B2C_Customer', '*'), ('01', 'Additional_Attribute', 'PH');

-- Business data (GData): companies, the season, validity units, more-info definitions, tickets and what each price
-- group sells them for (usage and price). IsReload marks top-up tickets, IsPayLater the ticket that bills overuse.
CREATE TABLE Company (Code varchar(10) PRIMARY KEY, Name varchar(60));
INSERT INTO Company VALUES ('01', 'Alpine Lifts');
CREATE TABLE GDConfig (StartDate date, EndDate date);
INSERT INTO GDConfig VALUES ('2026-11-01', '2027-04-30');
CREATE TABLE Unit (CompanyCode varchar(10), Code varchar(10), NumberOfRefUnit integer, RefUnit integer);
INSERT INTO Unit VALUES ('01', 'D', 1, 2), ('01', 'W', 7, 2), ('01', 'H', 1, 1);
CREATE TABLE MoreInfo (CompanyCode varchar(10), Code varchar(10), MIType integer);
INSERT INTO MoreInfo VALUES ('01', 'PH', 1), ('01', 'NM', 0);
CREATE TABLE Ticket (CompanyCode varchar(10), Code varchar(10), Label varchar(60), ProductType_Code varchar(10), CustomerType_Code varchar(10),
  Unit_CompanyCode varchar(10), Unit_Code varchar(10), PermissionType integer, PermissionNumberOfUnits integer, DepositAllowed smallint,
  ValidityDateType integer, Duration integer, DurationUnit integer, WithoutUsage smallint, EndSeason smallint, ValidityDate date,
  IsReload smallint DEFAULT 0, IsPayLater smallint DEFAULT 0);
INSERT INTO Ticket VALUES
  ('01', 'SKD', 'Ski day pass', 'SK', 'AD', '01', 'D', 0, NULL, 1, 0, NULL, 2, 0, 0, NULL, 0, 0),
  ('01', 'SKW', 'Ski week pass', 'SK', 'AD', '01', 'W', 0, NULL, 1, 1, 7, 2, 1, 0, NULL, 0, 0),
  ('01', 'MDC', 'Ski days card', 'SK', 'AD', '01', 'D', 2, 5, 1, 2, NULL, 2, 0, 1, NULL, 0, 0),
  ('01', 'PTC', 'Points card', 'PT', 'AD', '01', 'D', 3, 20, 0, 2, NULL, 2, 0, 1, NULL, 0, 0),
  ('01', 'PTR', 'Points reload', 'PT', 'AD', '01', 'D', 3, 10, 0, 2, NULL, 2, 0, 1, NULL, 1, 0),
  ('01', 'HRS', 'Hours ticket', 'TT', 'AD', '01', 'H', 4, 4, 0, 1, 4, 1, 0, 0, NULL, 0, 0),
  ('01', 'HPL', 'Hours paid later', 'TT', 'AD', '01', 'H', 4, 1, 0, 1, 1, 1, 0, 0, NULL, 0, 1),
  ('01', 'MUS', 'Museum entry', 'MU', 'AD', '01', 'D', 0, NULL, 0, 2, NULL, 2, 0, 0, '2026-12-31', 0, 0);
CREATE TABLE PriceGroupTicket (PriceGroupCompanyCode varchar(10), PriceGroupCode varchar(10), TicketCompanyCode varchar(10), TicketCode varchar(10),
  Usage integer, Price numeric(10,2));
INSERT INTO PriceGroupTicket VALUES ('01', 'PUB', '01', 'SKD', 1, 52), ('01', 'PUB', '01', 'SKD', 3, 145), ('01', 'PUB', '01', 'SKW', 1, 290),
  ('01', 'PUB', '01', 'MDC', 1, 230), ('01', 'PUB', '01', 'PTC', 1, 80), ('01', 'PUB', '01', 'PTR', 1, 38), ('01', 'PUB', '01', 'HRS', 1, 34),
  ('01', 'PUB', '01', 'HPL', 1, 9), ('01', 'PUB', '01', 'MUS', 1, 12);
