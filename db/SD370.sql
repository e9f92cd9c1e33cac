-- SD370: the access-control database (photos of the controls, and the OCC workstation mapping).
CREATE FUNCTION concat_plus(text, text) RETURNS text AS 'select $1 || $2' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (leftarg = text, rightarg = text, function = concat_plus);
CREATE FUNCTION text_same(text) RETURNS text AS 'select $1' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (rightarg = text, function = text_same);

CREATE TABLE UAF (chid smallint, rsnr varchar(40), gsnr integer, kanr integer, esnr integer, vfdt timestamp,
  andt timestamp, bect smallint, adnr integer, grnr integer, btyp smallint, psnr varchar(40), bmps bytea, dcid varchar(60));
CREATE TABLE GKI (kanr integer, wsid integer, grnr integer);
CREATE TABLE GGR (grnr integer, gsnr integer, ponr integer);
CREATE TABLE PPO (ponr integer);
