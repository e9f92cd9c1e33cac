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
CREATE TABLE GDConfig (StartDate date, EndDate date, FrenchFiscalRule smallint DEFAULT 0, TermPayment_Code varchar(10) DEFAULT '');
INSERT INTO GDConfig VALUES ('2026-11-01', '2027-04-30');
CREATE TABLE Unit (CompanyCode varchar(10), Code varchar(10), NumberOfRefUnit integer, RefUnit integer);
INSERT INTO Unit VALUES ('01', 'D', 1, 2), ('01', 'W', 7, 2), ('01', 'H', 1, 1);
CREATE TABLE MoreInfo (CompanyCode varchar(10), Code varchar(10), MIType integer, Label varchar(60));
INSERT INTO MoreInfo VALUES ('01', 'PH', 1, 'Photo'), ('01', 'NM', 0, 'Name');
CREATE TABLE Ticket (CompanyCode varchar(10), Code varchar(10), Label varchar(60), ProductType_Code varchar(10), CustomerType_Code varchar(10),
  Unit_CompanyCode varchar(10), Unit_Code varchar(10), PermissionType integer, PermissionNumberOfUnits integer, DepositAllowed smallint,
  ValidityDateType integer, Duration integer, DurationUnit integer, WithoutUsage smallint, EndSeason smallint, ValidityDate date,
  IsReload smallint DEFAULT 0, IsPayLater smallint DEFAULT 0, MinUnit smallint DEFAULT 1, TaxCode varchar(10) DEFAULT 'T1');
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

-- GGImport (006): the login's cashier and cash desk with their rights and the company's, the pick lists, and the
-- tables its workers write (one column per member of the GData, GGCLient and GSale objects).
CREATE TABLE Cashier (CompanyCode varchar(255), Code varchar(255), Name varchar(255), Surname varchar(255));
CREATE TABLE CashDesk (CompanyCode varchar(255), Code varchar(255), Label varchar(255), CashDeskModel_Code 
  varchar(255));
CREATE TABLE ContractCustomer (AccountCode varchar(255), AccountCompanyCode varchar(255), ActCalendar_Code 
  varchar(255), ActCalendar_CompanyCode varchar(255), ActCalendar_Type varchar(255), ActivityCode varchar(255), 
  Address1 varchar(255), Address2 varchar(255), Address3 varchar(255), BAddress1 varchar(255), BAddress2 varchar(255), 
  BAddress3 varchar(255), BContactName varchar(255), BCountry varchar(255), BFaxNumber varchar(255), BMail 
  varchar(255), BPostCode varchar(255), BTelephonNumber varchar(255), BTown varchar(255), BigDeliveryNote integer, 
  BillingPeriod varchar(255), BillingPeriod_CompanyCode varchar(255), CashDeskPayment varchar(255), Code varchar(255), 
  Comment varchar(255), CompanyCode varchar(255), ContactJob varchar(255), ContactName varchar(255), ContactSurName 
  varchar(255), ContractType integer, Contract_Code varchar(255), Contract_CompanyCode varchar(255), Country 
  varchar(255), CustomerType varchar(255), CustomerType_CompanyCode varchar(255), DateOfPayment varchar(255), 
  DateOfPaymentType varchar(255), DateOfPaymentType_CompanyCode varchar(255), DateOfPayment_CompanyCode varchar(255), 
  DefaultPayment varchar(255), DefaultPayment_CompanyCode varchar(255), DeliveryNoteCopyQuantity smallint, 
  DeliveryNoteValid varchar(255), DunningDate_Code varchar(255), DunningDate_CompanyCode varchar(255), ExternalRef 
  varchar(255), FaxNumber varchar(255), Group_Code varchar(255), Group_CompanyCode varchar(255), Group_Type 
  varchar(255), InsertDate timestamp, InvoicingWithGroup varchar(255), LegalStatus varchar(255), Mail varchar(255), 
  Name varchar(255), Nationality varchar(255), Nationality_CompanyCode varchar(255), NumberOfVoucher varchar(255), 
  OrderEntry varchar(255), PaymentGroup_Code varchar(255), PaymentGroup_CompanyCode varchar(255), PaymentGroup_Type 
  varchar(255), PostCode varchar(255), SmallDeliveryNote integer, SortOrder smallint, TaxID varchar(255), 
  TelephonNumber varchar(255), Town varchar(255), UpdateDate timestamp, Valid smallint);
CREATE TABLE InfoList (Code varchar(255), CompanyCode varchar(255), Label varchar(255));
CREATE TABLE InfoListItem (Code varchar(255), CompanyCode varchar(255), InfoList_Code varchar(255), Label 
  varchar(255));
CREATE TABLE TCurrency (CompanyCode varchar(255), Code varchar(255), CurrencyFormat varchar(255), Decimals smallint, 
  Main smallint, Label varchar(60));
CREATE TABLE Client (Address1 varchar(255), Address2 varchar(255), Address3 varchar(255), Address4 varchar(255), 
  BirthDate timestamp, CExternalRef varchar(255), ClientType varchar(255), Code varchar(255), Comment varchar(255), 
  CommercialMailing smallint, CompanyCode varchar(255), ContractCustomer_Code varchar(255), 
  ContractCustomer_CompanyCode varchar(255), Country_ListCode varchar(255), FaxNumber varchar(255), Heading_ListCode 
  varchar(255), IdentityNum varchar(255), Identity_ListCode varchar(255), InsertDate timestamp, Mail varchar(255), 
  Mailing smallint, MobilNumber varchar(255), NPAI smallint, Name varchar(255), Nationality_ListCode varchar(255), 
  PostCode varchar(255), Sex varchar(255), SurName varchar(255), TelephonNumber varchar(255), ThirdPartMailing 
  smallint, Town varchar(255), UpdateDate timestamp, Valid smallint);
CREATE TABLE Family (Code varchar(255), CompanyCode varchar(255), FExternalRef varchar(255), FamilyType_ListCode 
  varchar(255), Label varchar(255), Mailing smallint);
CREATE TABLE Member (Client_Code varchar(255), CompanyCode varchar(255), FamilyChef smallint, FamilyLink_ListCode 
  varchar(255), Family_Code varchar(255));
CREATE TABLE BadgeHisto (CardSystemCode smallint, CardType smallint, CashState_InternalRef varchar(255), CauseDate 
  timestamp, Cause_ListCode varchar(255), Client_Code varchar(255), CompanyCode varchar(255), ContractCode 
  varchar(255), DeliveryDate timestamp, EndValidityDate timestamp, InternalRef varchar(255), Manual varchar(255), 
  NumBadge varchar(255), Valid smallint);
CREATE TABLE COrder (Address1 varchar(255), Address2 varchar(255), Address3 varchar(255), Client_Code varchar(255), 
  Code varchar(255), Comment varchar(255), CompanyCode varchar(255), Country_ListCode varchar(255), ExpectedSaleDate 
  timestamp, ExternalRef varchar(255), OrderDate timestamp, OrderSource_ListCode varchar(255), PostCode varchar(255), 
  SaleCashDeskModel varchar(255), SendToHome smallint, Status_ListCode varchar(255), TotalAmount double precision, Town 
  varchar(255));
CREATE TABLE SOOrder (Amount double precision, ClientCompanyCode varchar(255), Client_Code varchar(255), CompanyCode 
  varchar(255), Deposit smallint, EndValidityDate timestamp, ExternalRef varchar(255), InsertNum smallint, InternalRef 
  bigint, MainCurrencyCode varchar(255), MainInternalRef bigint, OrderCompanyCode varchar(255), Order_Code 
  varchar(255), PriceGroupCode varchar(255), Quantity smallint, StartValidityDate timestamp, TaxRate double precision, 
  TicketCode varchar(255), TicketCompanyCode varchar(255), TicketLabel varchar(255), TicketMinUnit smallint, 
  TicketPrice double precision, TicketUsage smallint);
CREATE TABLE SMIOrder (Companycode varchar(255), Info varchar(255), InternalRef bigint, MoreInfoCode varchar(255), 
  MoreInfoCompanyCode varchar(255), NumOrder smallint, Order_Code varchar(255), SOOrder_InternalRef bigint);
CREATE TABLE PaymentOrder (Amount double precision, Client_Code varchar(255), Code varchar(255), Comment 
  varchar(255), CompanyCode varchar(255), CurrencyAmount double precision, CurrencyCode varchar(255), 
  Currency_CompanyCode varchar(255), EndValidityDate timestamp, ExternalRef varchar(255), MainCurrencyCode 
  varchar(255), MainCurrency_CompanyCode varchar(255), PaymentDate timestamp, PaymentTypeCode varchar(255), 
  Payment_CompanyCode varchar(255));
CREATE TABLE CConfig (CompanyCode varchar(255), InfoListCause varchar(255), InfoListCountry varchar(255), 
  FamilyLinkList varchar(255), FamilyTypeList varchar(255), OrderSourceList varchar(255), OrderStatusList varchar(255));
CREATE TABLE SCashState (AccountingDate timestamp, CashDeskCode varchar(255), CashDeskModelCode varchar(255), 
  UserCode varchar(255), CompanyCode varchar(255), InternalRef varchar(255), Stopped smallint, Signature varchar(255));
CREATE TABLE SOperation (Amount double precision, Amountlabel varchar(255), ClientCode varchar(255), 
  ClientCompanyCode varchar(255), CompanyCode varchar(255), ContractCustomerCode varchar(255), CurrencyAmount double 
  precision, CurrencyCode varchar(255), Deposit smallint, Difference double precision, EndValidityDate timestamp, 
  ExternalRef varchar(255), InternalRef bigint, Label varchar(255), LinkQuantity smallint, NumFirstTicket integer, 
  OperationDate timestamp, OperationType integer, OrderCode varchar(255), OrderCompanyCode varchar(255), 
  PaymentTypeCode varchar(255), PriceGroupCode varchar(255), Quantity smallint, SCashState_InternalRef varchar(255), 
  StartValidityDate timestamp, TaxRate double precision, TicketCode varchar(255), TicketCompanyCode varchar(255), 
  TicketLabel varchar(255), TicketMinUnit smallint, TicketPrice double precision, TransactionCode integer, Usage 
  smallint, Voucher varchar(255));
CREATE TABLE SSaleMoreInfo (Code varchar(255), CompanyCode varchar(255), Info varchar(255), InternalRef bigint, 
  NumOrder smallint, Quantity smallint, SCashState_InternalRef varchar(255), SOperation_InternalRef bigint, Store 
  smallint);
CREATE TABLE SPaymentMoreInfo (Code varchar(255), CompanyCode varchar(255), Info varchar(255), SCashState_InternalRef 
  varchar(255), SOperation_InternalRef bigint);
CREATE TABLE CompanyRight (CompanyCode varchar(10), RightCode varchar(40));
CREATE TABLE CashierRight (CompanyCode varchar(10), Cashier_Code varchar(10), RightCode varchar(40));
CREATE TABLE CashDeskModel (CompanyCode varchar(10), Code varchar(10), Label varchar(60));
CREATE TABLE PaymentType (CompanyCode varchar(10), Code varchar(10), Label varchar(60));
CREATE TABLE PriceGroup (CompanyCode varchar(10), Code varchar(10), Label varchar(60));
CREATE TABLE Account (CompanyCode varchar(10), Code varchar(10), Label varchar(60));
CREATE TABLE TaxRate (CompanyCode varchar(10), TaxCode varchar(10), StartDate timestamp, Rate double precision);
CREATE TABLE G7Link (RefRight integer, RefLeft integer, TicketCode varchar(20), Usage smallint);
INSERT INTO CompanyRight VALUES ('01', 'SCRMClientManagement'), ('01', 'SCRMFamilyManagement'), ('01', 'SCRMOrderManagement');
INSERT INTO Cashier VALUES ('01', 'C1', 'Admin', 'Import');
INSERT INTO CashierRight VALUES ('01', 'C1', 'SIUpdate');
INSERT INTO CashDeskModel VALUES ('01', 'M1', 'Main desk model');
INSERT INTO CashDesk VALUES ('01', 'D1', 'Main desk', 'M1');
INSERT INTO TCurrency VALUES ('01', 'EUR', '0.00', 2, 1, 'Euro');
INSERT INTO PaymentType VALUES ('01', 'CASH', 'Cash'), ('01', 'CARD', 'Card');
INSERT INTO PriceGroup VALUES ('01', 'PUB', 'Public');
INSERT INTO TaxRate VALUES ('01', 'T1', '2000-01-01', 5.5);
INSERT INTO Account VALUES ('01', 'A1', 'Main account');
