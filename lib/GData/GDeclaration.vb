Public Class GDeclaration
   Public Enum EContractCUType
      ECUT_None = 0
   End Enum

   Public Enum EDeliveryNoteProperties
      EDNP_NoneDelivery = 0
   End Enum
End Class
