''' <summary>
''' The enumerations of the DTA data. Values are stored as numbers in the GDTA database.
''' </summary>
Public Module GDeclaration

    ''' <summary>The operations of the DTA web service; the member name is the service name in logs and flows.</summary>
    Public Enum EContractorService
        GetProductCatalog = 1
        GetContractorData = 2
        BookOrders = 3
        CancelItems = 4
        CancelTicketItems = 5
        BlockIdentifications = 6
        UnblockIdentifications = 7
        CheckOrderConsumptionStatus = 8
        CheckOnlineStatus = 9
        GetPermission = 10
        GetPermissions = 11
        BlockPermissions = 12
        UnblockPermissions = 13
        GetVersion = 14
    End Enum

    ''' <summary>The access-control system of a company; 0 is no value.</summary>
    Public Enum EControlType
        NONE = 0
        NAC = 1
        T370 = 2
        HS2 = 3
    End Enum

    Public Enum ELogType
        Trace = 0
        Info = 1
        Warning = 2
        Failure = 3
    End Enum

    Public Enum EOrderType
        Productive = 0
        Reserved = 1
        Retry = 2
    End Enum

    Public Enum EDeliveryMode
        NEW_PERMISSION = 0
        PAYMENT = 1
        PICKUP = 2
    End Enum

    Public Enum EOperationType
        CREATE_PRODUCT = 0
        CANCEL_PRODUCT = 1
    End Enum

    ''' <summary>How far the back office has produced a booked ticket.</summary>
    Public Enum EIntegrationStatus
        Booked = 0
        PartlyProduced = 1
        Produced = 2
    End Enum

    Public Enum EGender
        NONE = 0
        FEMALE = 1
        MALE = 2
    End Enum

End Module
