''' <summary>
''' Message groups of the device drivers in their message files.
''' </summary>
Public Enum MessageSet
    gdrvco_qComConfigMessages = 1
    gco_TransportPosition = 2
    gco_TestPattern = 3
End Enum
