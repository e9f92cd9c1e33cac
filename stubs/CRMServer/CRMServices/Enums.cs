// Stand-in of the CRM server's service contracts (Torvozo.CRMServices): the enums that part 008 uses.
// Where the part writes one enum member under several names, the names are aliases of one value.
namespace Torvozo.CRMServices
{
    public enum B2CCustomerContactTypeEnum { B2COne, B2BOne, Client = B2COne, Contact = B2BOne }
    public enum OrderStatusEnum { Pending, Submitted, Produced, Delivered, Closed, Cancelled, Archived }
    public enum OrderLimitationEnum { Unrestricted, B2CCustomer, LabelCreation, Produced, Unconfirmed, UnconfirmedByDeadline }
    public enum OrderFunctionEnum { Edit, GuestData, ModifyConformity, ModifyOperations, Reporting }
    public enum OrderConformityStatusEnum { Undefined, Unchecked, Incomplete, Checked, Invalid, Blocked }
    public enum OrderDeliveryModeEnum { Undefined, Home, Pickup, Address = Home, ByPostal = Home, Collect = Pickup }
    public enum OrderLetterAndLabelEnum { CreateData, DeliveryLetter, EMailDelivery, EMailNoConformity, NoConformityLetter, PrintList, ReservationLabel }
    public enum OrderOperationStatusEnum { Valid, Removed }
    public enum OrderOperationProductTypeEnum { TicketProduct, Package, Merchandise }
    public enum OrderDataListEnum { B2BCustomers, Countries, Locations, OrderRejectionReasons, OrderSources, PaymentTypes }
    public enum CardDataListEnum { BlockingReasonList, CardTypeList, ContractList }
    public enum CardFunctionEnum { EditContract, LinkAContract, SetCardBlocked, SetCardValid, UpdateCardTypeCardContextFunction }
    public enum CardQuantityEnum { One, Several }
    public enum B2CMandatoryFieldsEnum
    {
        Address1, Address2, Address3, Address4, BirthDate, Country, CustomerType, EMail, Fax, FirstName, Heading, Kind, MobilePhone, Name, Nationality, Phone, Photo, Town, ZipCode,
        B2CCustomerTypeId = CustomerType, CountryId = Country, FaxNumber = Fax, HeadingId = Heading, LastName = Name, MobilePhoneNumber = MobilePhone, NationalityId = Nationality, PhoneNumber = Phone
    }
    public enum B2CCustomerKindEnum { None, Male, Female }
    public enum B2CCustomerLinksFunctionEnum { AddLink, OpenLinked, RemoveLink }
    public enum LetterConfigurationValidationValueEnum { OK, LetterPrinterIsNotValid, ReservationLetterTemplateIsNotValid, NonconformityLetterTemplateIsNotValid, LabelPrinterIsNotValid, LabelTemplateIsNotValid, ReservationMailTemplateIsNotValid, NonconformityMailTemplateIsNotValid, FilePathDataExportIsNotValid }
    public enum AutomaticLetterLabelProductionModeEnum { AfterEachReservation, AtTheEndOfTheBatch, AtConformityChecking }
    public enum AutomaticDataExportProductionModeEnum { OneFilePerDay, OneFilePerDayAndBatch }
    [System.Flags] public enum AvailableProperties4OrderWindow { None = 0, B2BCustomer = 1, Comment = 2, ConformityStatus = 4, DeliveryAddress = 8, DeliveryDate = 16, DeliveryMode = 32, ExpiryDate = 64, ExternalRef = 128, LocationId = 256, OrderDate = 512, RejectionReasonId = 1024, Source = 2048 }
    [System.Flags] public enum AvailableProperties4B2CCustomerWindow { None = 0, Cards = 1, Groups = 2, GroupsOfGroup = 4, ListOfChilds = 8, ListOfParents = 16 }
}
