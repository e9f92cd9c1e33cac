''' <summary>
''' Gathers, as nested enums, the numeric codes shared across the module: file and path kinds,
''' import kinds, data operations, reference field codes, error, trace and summary message numbers,
''' and builder and task settings. The class holds no code or state and is used only through its
''' enum names. Many members are second names whose value comes from another member, from another
''' enum here, or from GBasic's error levels. Because enums compare by number, two names with one
''' value cannot be told apart at run time, and renumbering a base member moves every name that
''' refers to it.
''' </summary>
Public Class GDeclaration

    ''' <summary>
    ''' Each member is a separate power of two, so several file kinds fit in one Integer: EHFTTrace
    ''' Or EHFTSummary is 6, which no single member uses, and And with 4 tests for the summary bit.
    ''' </summary>
    Public Enum EFileType
        EHFTNone = 0
        EHFTFileImp = 1
        EHFTTrace = 2
        EHFTSummary = 4
        EHFTDataReport = 8
    End Enum

    ''' <summary>
    ''' The last five names reuse earlier values: ECONAbsoluteFilePath and EFPTFile are 1, EFPTDIR
    ''' 2, EFPTEXE 3 and EFPTBuilderType 4, so a Select Case on either name of a pair takes the same
    ''' branch.
    ''' </summary>
    Public Enum EFilePathType
        EFPTNone = 0
        EFPTFixed = 1 ' fixed path
        EFPTAsked = 2 ' path is asked for at running time
        EFPTUseCurrent = 3 ' CurrentDirectory
        EFPTBuilt = 4 ' path is built base on curtrent date
        ECONAbsoluteFilePath = EFPTFixed
        EFPTEXE = EFPTUseCurrent
        EFPTBuilderType = EFPTBuilt
        EFPTDIR = EFPTAsked
        EFPTFile = EFPTFixed
    End Enum

    ''' <summary>
    ''' Members are powers of two from 1 up to 16384, one bit each, so an Integer can carry a set of
    ''' import kinds; the next free bit is 32768.
    ''' </summary>
    Public Enum EImportType
        EITNone = 0
        EITClient = 1
        EITContractCustomer = 2
        EITInfoList = 4
        EITInfoListItem = 8
        EITBadgeHisto = 16
        EITFamily = 32
        EITMember = 64
        EITSCashState = 128
        EITSOperation = 256
        EITSSaleMoreInfo = 512
        EITSPaymentMoreInfo = 1024
		EITOrder = 2048
		EITOrderOperation = 4096
		EITOrderMoreInfo = 8192
        EITPaymentOrder = 16384
    End Enum

    ''' <summary>
    ''' These values run 1 to 4 and are not bits: EDOInsert Or EDOInsertUpdate gives 3, which is
    ''' EDODelete. EDOAdd is a second name for EDOInsert.
    ''' </summary>
    Public Enum EDataOperation
        EDONone = 0
        EDOInsert = 1
        EDOInsertUpdate = 2
        EDODelete = 3
        EDOUpdate = 4
        EDOAdd = EDOInsert
    End Enum

    ''' <summary>
    ''' The numbering differs from EDataOperation: update is 2 here but 4 there, so a plain cast of
    ''' EDOUpdate into this enum gives 4, which has no member here.
    ''' </summary>
    Public Enum EDataOperationType
        EDOTNone = 0
        EDOTInsert = 1
        EDOTUpdate = 2
        EDOTDelete = 3
    End Enum

    ''' <summary>
    ''' Codes 49, 52 and 56 have no member, so a stored value with one of those numbers has no name.
    ''' Members from ERILineNumber on continue at 141, after the last field code, 140.
    ''' </summary>
    Public Enum ERefInfoCode
        ERINone = 0
        ERISeparator = 1
        ERINeutralField = 2
        ERI_CC_Code = 3
        ERI_CC_Name = 4
        ERI_CC_Address1 = 5
        ERI_CC_Address2 = 6
        ERI_CC_Address3 = 7
        ERI_CC_PostCode = 8
        ERI_CC_Country = 9
        ERI_CC_Town = 10
        ERI_CC_TelephonNumber = 11
        ERI_CC_FaxNumber = 12
        ERI_CC_Mail = 13
        ERI_CC_Comment = 14
        ERI_CC_Contract_Code = 15
        ERI_CC_Nationality = 16
        ERI_CC_DateOfPayment = 17
        ERI_CC_DateOfPaymentType = 18
        ERI_CC_AccountCode = 19
        ERI_CC_ContactName = 20
        ERI_CC_ContactSurname = 21
        ERI_CC_Valid = 22
        ERI_IL_Code = 23
        ERI_IL_Label = 24
        ERI_ILI_Code = 25
        ERI_ILI_Label = 26
        ERI_CLI_Code = 27
        ERI_CLI_Name = 28
        ERI_CLI_Surname = 29
        ERI_CLI_Sex = 30
        ERI_CLI_BirthDate = 31
        ERI_CLI_Mailing = 32
        ERI_CLI_Address1 = 33
        ERI_CLI_Address2 = 34
        ERI_CLI_Address3 = 35
        ERI_CLI_Address4 = 36
        ERI_CLI_PostCode = 37
        ERI_CLI_Town = 38
        ERI_CLI_CountryCode = 39
        ERI_CLI_Nationality = 40
        ERI_CLI_TelephonNumber = 41
        ERI_CLI_MobileNumber = 42
        ERI_CLI_FaxNumber = 43
        ERI_CLI_Mail = 44
        ERI_CLI_IdentityListCode = 45
        ERI_CLI_IdentityNum = 46
        ERI_CLI_Comment = 47
        ERI_CLI_Heading = 48
        ERI_CLI_ContractCustomerCode = 50
        ERI_Order_SaleCashDeskModel = 51
        ERI_CLI_Type = 53
        ERI_CLI_Valid = 54
        ERI_CLI_ExternalRef = 55
        ERI_CLI_NPAI = 57
        ERI_BH_NumBadge = 58
        ERI_BH_DeliveryDate = 59
        ERI_BH_Valid = 60
        ERI_BH_CauseDate = 61
        ERI_BH_CauseListCode = 62
        ERI_BH_EndValidityDate = 63
        ERI_FMY_Code = 64
        ERI_FMY_Label = 65
        ERI_FMY_TypeListCode = 66
        ERI_FMY_ExternalRef = 67
        ERI_FMY_Mailing = 68
        ERI_MBR_FamilyChef = 69
        ERI_MBR_LinkListCode = 70
        ERI_CC_CustomerType = 71
        ERI_SO_Quantity = 72
        ERI_SO_Amount = 73
        ERI_Ticket_FullCode = 74
        ERI_SO_TaxRate = 75
        ERI_SO_Difference = 76
        ERI_SO_CurrencyCode = 77
        ERI_SO_PriceGroupCode = 78
        ERI_SO_Voucher = 79
        ERI_Ticket_ShortCode = 80
        ERI_Ticket_Usage = 81
        ERI_Ticket_MinUnit = 82
        ERI_Ticket_StartValidityDate = 83
        ERI_Ticket_EndValidityDate = 84
        ERI_Order_Code = 85
        ERI_SO_OperationDate = 86
        ERI_SO_OperationType = 87
        ERI_SCS_CashDeskModelCode = 88
        ERI_SCS_UserCode = 89
        ERI_SO_PaymentTypeCode = 90
        ERI_SO_ExternalRef = 91
        ERI_SMI_Code = 92
        ERI_SMI_Info = 93
        ERI_SMI_Store = 94
        ERI_DTL_LeftRef = 95
        ERI_DTL_RightRef = 96
        ERI_Order_Comment = 97
        ERI_Order_ExternalRef = 98
        ERI_Order_OrderDate = 99
        ERI_Order_SendToHome = 100
        ERI_Order_Address1 = 101
        ERI_Order_Address2 = 102
        ERI_Order_Address3 = 103
        ERI_Order_PostCode = 104
        ERI_Order_Town = 105
        ERI_Order_CountryListCode = 106
        ERI_Order_ExpectedSaleDate = 107
        ERI_Ticket_UsageCode = 108
        ERI_BH_CardSystemCode = 109
        ERI_BH_CardType = 110
        ERI_BH_ContractCode = 111
		ERI_Order_OrderSource = 112
		ERI_Order_Status = 113
        ERI_SO_Deposit = 114
        ERI_SO_Label = 115
        ERI_CLI_CodeFromCardNumber = 116
        ERI_SCS_AccountingDate = 117
        ERI_SO_MainExternalRef = 118
        ERI_CC_Contract_Type = 119
        ERI_PORD_Code = 120
        ERI_PORD_PaymentTypeCode = 121
        ERI_PORD_Amount = 122
        ERI_PORD_PaymentDate = 123
        ERI_PORD_Comment = 124
        ERI_PORD_CurrencyAmount = 125
        ERI_PORD_CurrencyCode = 126
        ERI_PORD_ExternalRef = 127
        ERI_CC_TaxId = 128
        ERI_CC_BContactName = 129
        ERI_CC_BAddress1 = 130
        ERI_CC_BAddress2 = 131
        ERI_CC_BAddress3 = 132
        ERI_CC_BPostCode = 133
        ERI_CC_Btown = 134
        ERI_CC_Bcountry = 135
        ERI_CC_BTelephonNumber = 136
        ERI_CC_BFaxNumber = 137
        ERI_CC_Bmail = 138
		ERI_CLI_CommercialMailing = 139
		ERI_CLI_ThirdPartMailing = 140
        ''' <summary>
        ''' The names from here to ERICreationDate reuse earlier codes, such as ERISex, ERIGender
        ''' and ERICMemberGender, all 30; for a shared value ToString and Enum.GetName give only one
        ''' of the names, so codes are told apart by value, not by name.
        ''' </summary>
        ERICNone = ERINone
        ERISex = ERI_CLI_Sex
        ERIGender = ERI_CLI_Sex
        ERICMemberGender = ERI_CLI_Sex
        ERISaleCardType = ERI_BH_CardType
        ERICodeCurrency = ERI_SO_CurrencyCode
        ERICreationDate = ERI_SCS_AccountingDate
        ''' <summary>
        ''' A new code needs a number above 148, the highest in use, or it becomes one more name for
        ''' an existing code.
        ''' </summary>
        ERILineNumber = 141
        ERICodeImp = 142
        ERICodeExp = 143
        ERICodeAscii = 144
        ERICodeSeason = 145
        ERIDayType = 146
        ERIAccountType = 147
        ERICSaleCodeValidityReason = 148
	End Enum

	''' <summary>
	''' The first error is 0, which is also what an EErrGlobal variable holds before it is assigned,
	''' so an unset variable reads as EGEErrSCSNotConnected.
	''' </summary>
	Public Enum EErrGlobal
        EGEErrSCSNotConnected = 0
        EGEErrObjNotFoundFromRef = 1
        EGEErrInvalidBuildingField = 2
        EGEErrCSBalanceNotOK = 3
        EGEErrTicketNotFoundFromSDRef = 4
        EGEErrTaxRateNotFound = 5
        EGEErrWorkerNotAllowed = 6
        EGEErrCanceledByUser = 7
        EGEErrDateOutOfSeason = 8
        EGEErrNotAllowedInAutomatic = 9
        EGEErrObjectNotFound = 10
        EGEErrBuildingFailed = 11
        EGEErrBuilderNotFound = 12
        EGEErrInvalidPathBuilder = 13
        EGEErrFieldLengthOverFlow = 14
        EGEErrSignPosition = 15
    End Enum

    ''' <summary>
    ''' Number 24 has no member. EObjectName, EMessageType, EMType and EDomain take some of their
    ''' values from members here, so renumbering one of those members changes them too.
    ''' </summary>
    Public Enum EGGIMPDomain
        EGGIMPDRefInfo = 0
        EGGIMPDRefInfoComment = 1
        EGGIMPDTypeImp = 2
        EGGIMPDfrmBatch = 3
        EGGIMPDGMTranslation = 4
        EGGIMPDfrmImport = 5
        EGGIMPDSaleOperationType = 6
        EGGIMPDSingleObjectNames = 7
        EGGIMPDGMLine = 8
        EGGIMPDDataOperation = 9
        EGGIMPDfrmLine = 10
        EGGIMPDfrmCopyLine = 11
        EGGIMPDGMColImp = 12
        EGGIMPColImpProperty = 13
        EGGIMPDDataType = 14
        EGGIMPDfrmRefInfoList = 15
        EGGIMPDGMBatch = 16
        EGGIMPDHistoFileType = 17
        EGGIMPDBuilderItemType = 18
        EGGIMPDfrmWorking = 19
        EGGIMPDTrace = 20
        EGGIMPGWGlobal = 21
        EGGIMPDSummary = 22
        EGGIMPDDataOperationType = 23
        EGGIMPDGlobalMessage = 25
        EGGIMPDBuilderItemProperty = 26
        EGGIMPDErrValidity = 27
        EGGIMPDGlobalErr = 28
        EGGIMPDfrmAskValue = 29
        EGGIMPDFilePathType = 30
        EGGIMPDTaskImpType = 31
        EGGIMPDTaskStartType = 32
        EGGIMPDTaskImpProperty = 33
        EGGIMPDPluralObjectNames = 34
    End Enum

    Public Enum ETraceMessage
        ETMArchiveCreating = 0
        ETMStartWork = 1
        ETMEndWork = 2
        ETMError = 3
        ETMWarning = 4
        ETMClass = 5
        ETMMethod = 6
        ETMDescription = 7
        ETMCode = 8
        ETMOpenFile = 9
        ETMTreatingData = 10
        ETMErrMoreDetails = 11
        ETMTextTruncated = 12
        ETMCreatingCS = 13
        ETMRunningShellCmd = 14
        ETMDeletingFile = 15
        ETMBuildingClientCode = 16
        ETMBuildingOrderCode = 17
        ETMBuildingFamilyCode = 18
        ETMBuildingPaymentOrderCode = 19
    End Enum

    ''' <summary>
    ''' Number 6 is unused, between ESMStat (5) and ESMStartRun (7).
    ''' </summary>
    Public Enum ESummaryMessage
        ESMResultTitle = 0
        ESMRunMode = 1
        ESMAutomatic = 2
        ESMManual = 3
        ESMUser = 4
        ESMStat = 5
        ESMStartRun = 7
        ESMEndRun = 8
        ESMResult = 9
        ESMSuccess = 10
        ESMFail = 11
        ESMDRunDuration = 12
        ESMInsert = 13
        ESMUpdate = 14
        ESMDelete = 15
        ESMBatchList = 16
    End Enum

    ''' <summary>
    ''' EDBoolean is a second name for EDTBit, 3; EFieldValueType.EFVTBoolean and
    ''' EFieldType.EFTBoolean take the same 3, and EFieldType.EFTMoney takes EDTNum, 1.
    ''' </summary>
    Public Enum EDataType
        EDTText = 0
        EDTNum = 1
        EDTDate = 2
        EDTBit = 3
        EDBoolean = EDTBit
    End Enum

    ''' <summary>
    ''' Members after EBITPaymentOrderCode are second names for 1 to 10: EBITPrinterCode and
    ''' EBITFamilyCode are both 9 and EBITPages and EBITNow both 6, so each pair is one value and
    ''' one Select Case branch at run time.
    ''' </summary>
    Public Enum EBuilderItemType
        EBITNone = 0
        EBITCounter = 1
        EBITConstValue = 2
        EBITFieldLinked = 3
        EBITFieldX = 4
        EBITFilePrefix = 5
        EBITNow = 6
        EBITClientCode = 7
        EBITOrderCode = 8
        EBITFamilyCode = 9
        EBITPaymentOrderCode = 10
        EBITConst = EBITConstValue
        EBITField = EBITFieldX
        EBITFirstLetter = EBITFieldLinked
        EBITBKVariable = EBITFilePrefix
        EBITPages = EBITNow
        EBITSCACode = EBITClientCode
        EBITSCCCode = EBITOrderCode
        EBITPrinterCode = EBITFamilyCode
        EBITPrinterSerialNumber = EBITPaymentOrderCode
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so an unassigned variable of this type, which holds 0, matches no
    ''' member; EColImpProperty and ETaskImpProperty start at 1 the same way.
    ''' </summary>
    Public Enum EBuilderItemProperty
        EBIPType = 1
        EBIPConstValue = 2
        EBIPVCounterStep = 3
        EBIPCounterFormat = 4
        EBIPFieldNumber = 5
        EBIPFirstPartial = 6
        EBIPLastPartial = 7
        EBIPNbPartial = 8
		EBIPOffset = 9
		EBIPCashDesk = 10
    End Enum

    Public Enum EColImpProperty
        ECIPValue = 1
        ECIPLength = 2
        ECIPVisible = 3
        ECIPAsked = 4
        ECIPReported = 5
    End Enum

    ''' <summary>
    ''' Members 0 to 7 are numbered here, while the last three take 9, 31 and 32 from EGGIMPDomain,
    ''' which keeps them clear of the first eight.
    ''' </summary>
    Public Enum EObjectName
        EONBatch = 0
        EONImport = 1
        EONLine = 2
        EONColImp = 3
        EONTranslation = 4
        EONRefInfo = 5
        EONBuilder = 6
		EONTaskImp = 7
        EONDataOperation = EGGIMPDomain.EGGIMPDDataOperation
        EONTypeImpTask = EGGIMPDomain.EGGIMPDTaskImpType
        EONTaskStartType = EGGIMPDomain.EGGIMPDTaskStartType
	End Enum

    ''' <summary>
    ''' ETIPTaskType_Program is a second name for ETITShellCmd, 1, and ETIPTaskType_Call takes 3,
    ''' after ETITDeteteFile at 2.
    ''' </summary>
    Public Enum ETaskImpType
        ETITNone = 0
        ETITShellCmd = 1
        ETITDeteteFile = 2
        ETIPTaskType_Program = ETITShellCmd
        ETIPTaskType_Call = 3
    End Enum

    Public Enum ETaskImpProperty
        ETIPStartType = 1
        ETIPTaskType = 2
        ETIPTaskValue = 3
    End Enum

    Public Enum ETaskStartType
        ETSTNone = 0
        ETSTBeforeRun = 1
        ETSTAfterRun = 2
    End Enum

    ''' <summary>
    ''' EANone is 0, the value an unassigned EAtomicity variable holds; the other three count up
    ''' from 1.
    ''' </summary>
    Public Enum EAtomicity
        EANone = 0
        EABatch = 1
        EAImport = 2
        EALine = 3
    End Enum

    Public Enum EGlobalMessage
        EGMList = 0
        EGMSelect = 1
        EGMCode = 2
        EGMLabel = 3
        EGMRun = 4
        EGMIdentification = 5
        EGMNew = 6
        EGMMoveItem = 7
        EGMTypeImp = 8
        EGMComment = 9
        EGMTransVal = 10
        EGMTransValTrans = 11
        EGMDefaultValue = 12
        EGMFileLine = 13
        EGMMan = 14
        EGMWoman = 15
        EGMNext = 16
        EGMClear = 17
        EGMAtomicity = 18
        EGMSimulation = 19
        EGMEditionDate = 20
        EGMFirstTransaction = 21
        EGMOtherValue = 22
        EGMParameters = 23
    End Enum


    ' Other names of message groups and data types that some files use.
    Public Enum EMessageType
        EMT_ImportType = EGGIMPDomain.EGGIMPDTypeImp
        EMT_Form = EGGIMPDomain.EGGIMPDfrmLine
    End Enum

    Public Enum EMType
        EMTypeImp = EGGIMPDomain.EGGIMPDTypeImp
    End Enum

    Public Enum EDomain
        EDOBuilderItemType = EGGIMPDomain.EGGIMPDBuilderItemType
    End Enum

    Public Enum EMessageGroup
        EMGSaleCards = 41
    End Enum

    Public Enum EFieldValueType
        EFVTBoolean = EDataType.EDTBit
    End Enum

    Public Enum EFieldType
        EFTBoolean = EDataType.EDTBit
        EFTMoney = EDataType.EDTNum
    End Enum

    ' The error levels of GBasic, under the name some files give them.
    Public Enum EErrorLevel
        ''' <summary>
        ''' Each value is copied from GBasic.GDeclaration.EErrorLevel when this is compiled, so the
        ''' numbers follow GBasic's; ELError is one more name for EELError.
        ''' </summary>
        NoError = GBasic.GDeclaration.EErrorLevel.NoError
        EELError = GBasic.GDeclaration.EErrorLevel.EELError
        ELError = GBasic.GDeclaration.EErrorLevel.EELError
        EEError = GBasic.GDeclaration.EErrorLevel.EEError
        EERROR = GBasic.GDeclaration.EErrorLevel.EEError
        EEMajor = GBasic.GDeclaration.EErrorLevel.EEMajor
        ERLFatal = GBasic.GDeclaration.EErrorLevel.ERLFatal
    End Enum

End Class
