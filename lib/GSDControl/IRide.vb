''' <summary>Ride queries of an access-control system.</summary>
Public Interface IRide
   ''' <summary>Which passages count for invoicing: the first entry within gate counting, or each first entry of a day.</summary>
   Enum RideForInvoicingModeEnum
      EUseEntryWithinGateCounting = 0
      EUseFirstDayEntry = 1
   End Enum
End Interface
