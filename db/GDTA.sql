-- GDTA: the database of the DTA web service (parts 002/007): partners, their catalogs and credentials, the
-- access-control system of each company, the orders booked and cancelled, contacts and the audit log.
CREATE FUNCTION concat_plus(text, text) RETURNS text AS 'select $1 || $2' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (leftarg = text, rightarg = text, function = concat_plus);
CREATE FUNCTION text_same(text) RETURNS text AS 'select $1' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (rightarg = text, function = text_same);

CREATE TABLE DtaVersion (Version text);
CREATE TABLE Config (CompanyCode text PRIMARY KEY, ACType integer);
CREATE TABLE Partner (CompanyCode text, Code text, CashDeskCode text, Anonymous_CompanyCode text, Anonymous_ContactID text,
  PRIMARY KEY (CompanyCode, Code));
CREATE TABLE PartnerB2B (CompanyCode text, Code text, TicketSellerId text, ACSellerCode text);
CREATE TABLE CatalogDefinition (ClientId text, UserName text, Password text, PartnerCompanyCode text, PartnerCode text,
  ContractCompanyCode text, ContractCode text, CatalogInsertDate timestamp);
CREATE TABLE CatalogData (PartnerCompanyCode text, PartnerCode text, ContractCompanyCode text, ContractCode text, Xml text);
CREATE TABLE ContractorData (PartnerCompanyCode text, PartnerCode text, ContractCompanyCode text, ContractCode text, Xml text);
CREATE TABLE PartnerContractLock (PartnerCompanyCode text, PartnerCode text, ContractCompanyCode text, ContractCode text);
CREATE TABLE PublishedTicket (ContractCompanyCode text, ContractCode text, ProductId text, ConsumerCategoryId text,
  PriceCategoryId text, ACProductCode text);
CREATE TABLE Counter (CKey text PRIMARY KEY, CValue bigint);
CREATE TABLE AuditLog (LogDate timestamp, Partner_CompanyCode text, Partner_Code text, Contract_CompanyCode text,
  Contract_Code text, Service integer, LogType integer, State text);
CREATE TABLE Contact (CompanyCode text, ContactID text, ContactType text, DTAContactID text, Abbreviation text, Salutation text,
  Phone text, MobilePhone text, Fax text, EMail text, Website text, UpdateNeeded integer, Title text, FirstName text,
  MiddleName text, LastName text, AdditionalFirstName text, AdditionalLastName text, Gender integer, Nationality text,
  AcceptsMailing integer, BirthDate timestamp, Photo bytea, ClientCode text, Name text, Description text,
  AdditionalName text, Iban text, Unique_Id text, ContractCustomer_CompanyCode text, ContractCustomer_Code text,
  PRIMARY KEY (CompanyCode, ContactID));
CREATE TABLE Address (Contact_CompanyCode text, Contact_ContactID text, Position integer, FirstAddress text,
  SecondAddress text, ThirdAddress text, FourthAddress text, City text, PostalCode text, Region text, Country text);
CREATE TABLE ContactAttribute (Contact_CompanyCode text, Contact_ContactID text, AKey text, StringValue text);
CREATE TABLE DTAOrder (Id text, PartnerCompanyCode text, PartnerCode text, ContractCompanyCode text, ContractCode text,
  CanceledId text, OrderDate timestamp, PaymentTransactionCode text, VoucherNumber text, ConfirmationNumber text,
  DeliveryMode integer, ContactId text, TicketSellerId text, TicketSellerName text);
CREATE TABLE OrderItem (Id text, Order_Id text, PartnerCompanyCode text, PartnerCode text, Main_Id text, Position integer,
  ItemType text, OperationType integer, ProductId text, ContactId text, ConsumerCategoryId text, PriceCategoryId text,
  Quantity integer, CanceledQuantity integer, TicketPrice numeric, CurrencyCode text, OrderType integer,
  ReservationNumber text, ErrorCode integer, ErrorMessage text, ValidFrom timestamp, IsDepotTicket integer);
CREATE TABLE TicketItem (Id text, Order_Id text, OrderItem_Id text, PartnerCompanyCode text, PartnerCode text,
  Position serial, OperationType integer, ReservationNumber text, ACReservationNumber text, PermissionSerialNumber text,
  ACPermissionSerialNumber text, ContactId text, Photo bytea, IsCanceled integer, IntegrationStatus integer,
  ErrorCode integer, ErrorMessage text, IdentType text, ChipId text, SerialNumber text, LuhnNumber text,
  Identificator text, Symbology integer);
CREATE TABLE ItemAttribute (PartnerCompanyCode text, PartnerCode text, Order_Id text, Owner_Id text, AKey text,
  AType text, AValue text, AttributeTypeId text, MimeType text);

-- Seed: three companies, one a access-control system each (ACType 1 NAC, 2 T370, 3 HS2), a partner of each with
-- its credentials (ClientId / UserName / Password), catalog and contractor XML, and the tickets of the catalogs.
INSERT INTO DtaVersion VALUES ('9.0.1');
INSERT INTO Config VALUES ('C1', 1), ('01', 3), ('C3', 2);
INSERT INTO Partner (CompanyCode, Code, CashDeskCode) VALUES ('C1', 'P1', 'D1'), ('01', 'P1', 'D2'), ('C3', 'P1', 'D3');
INSERT INTO CatalogDefinition VALUES
  ('client-nac', 'reseller', 'secret', 'C1', 'P1', 'C1', 'K1', '2026-01-01'),
  ('client-hs2', 'reseller', 'secret', '01', 'P1', '01', 'K1', '2026-01-01'),
  ('client-370', 'reseller', 'secret', 'C3', 'P1', 'C3', 'K1', '2026-01-01');
INSERT INTO CatalogData SELECT PartnerCompanyCode, PartnerCode, ContractCompanyCode, ContractCode,
  '<Catalog xmlns="http://www.torvozo.com/contractor/dtaservice/v9/contractor"><Product ProductId="DAY" Name="Day pass">'
  || '<Price ConsumerCategoryId="ADULT" PriceCategoryId="STD" Amount="60.00" CurrencyCode="CHF"/>'
  || '<Price ConsumerCategoryId="CHILD" PriceCategoryId="STD" Amount="30.00" CurrencyCode="CHF"/></Product></Catalog>'
  FROM CatalogDefinition;
INSERT INTO ContractorData SELECT PartnerCompanyCode, PartnerCode, ContractCompanyCode, ContractCode,
  '<Contractor xmlns="http://www.torvozo.com/contractor/dtaservice/v9/contractor" CompanyCode="' || ContractCompanyCode
  || '"><Name>Mountain lifts ' || ContractCompanyCode || '</Name><City>Zermatt</City></Contractor>'
  FROM CatalogDefinition;
INSERT INTO PublishedTicket SELECT c, 'K1', 'DAY', cat, 'STD', 'T-DAY-' || cat
  FROM (VALUES ('C1'), ('01'), ('C3')) AS co(c), (VALUES ('ADULT'), ('CHILD')) AS ca(cat);
