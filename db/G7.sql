-- G7: the business database behind GData, GSDControl, GGCLient and GSale.
CREATE FUNCTION concat_plus(text, text) RETURNS text AS 'select $1 || $2' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (leftarg = text, rightarg = text, function = concat_plus);
CREATE FUNCTION text_same(text) RETURNS text AS 'select $1' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (rightarg = text, function = text_same);

-- Access-control settings (GSDControl): one row of common settings, and each company's DAZ server.
CREATE TABLE SDCommonConfig (RegionId integer, SqlLogin varchar(60), SqlPassword varchar(60), UseOcc smallint, WithoutDCID smallint);
INSERT INTO SDCommonConfig VALUES (0, 'postgres', '', 0, 0);
CREATE TABLE SDSkiCompany (CompanyCode varchar(10) PRIMARY KEY, DAZServer varchar(60), DAZDatabase varchar(60));
INSERT INTO SDSkiCompany VALUES ('01', '127.0.0.1', 'SD370');
