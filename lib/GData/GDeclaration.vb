''' <summary>Enumerations of the business data.</summary>
Public NotInheritable Class GDeclaration

   ''' <summary>
   ''' What a ticket's permission counts. The credit-based kinds carry three names each: days
   ''' (ETPermissionRefunds, GIORNI_VALIDITA, EUseCredit), points (ETPermissionPoints,
   ''' PUNTI_VALIDITA, EUseDistance) and time (ETPermissionTimeTickets, PERIODO, EUseCreditTmp).
   ''' </summary>
   Public Enum ETicketPermissionType
      ETPermissionNone = 0
      ACCESSI_CONSUMATI = 1
      ETPermissionRefunds = 2
      ETPermissionPoints = 3
      ETPermissionTimeTickets = 4
      GIORNI_VALIDITA = ETPermissionRefunds
      PUNTI_VALIDITA = ETPermissionPoints
      PERIODO = ETPermissionTimeTickets
      EUseCredit = ETPermissionRefunds
      EUseDistance = ETPermissionPoints
      EUseCreditTmp = ETPermissionTimeTickets
   End Enum

   ''' <summary>How a ticket's end of validity is found: from its unit, a duration, or a fixed date.</summary>
   Public Enum EValidityDateMode
      EVDTUnit = 0
      EVDTDuration = 1
      EVDTDate = 2
   End Enum

   Public Enum EMoreInfoType
      TEXTE = 0
      FOTOGRAFIA_SCANDITA = 1
   End Enum

   ''' <summary>The reference unit of a validity unit or duration.</summary>
   Public Enum ERefUnit
      EMinute = 0
      EHour = 1
      EDay = 2
      EWeek = 3
      EMonth = 4
      EYear = 5
   End Enum

   Public Enum EContractCUType
      ECUT_None = 0
   End Enum

   Public Enum EDeliveryNoteProperties
      EDNP_NoneDelivery = 0
   End Enum

   Private Sub New()
   End Sub
End Class
