Public Class GDeclaration
   ''' <summary>The kinds of cash-state operations; the ReservedForCancel kinds are cancels of the kind they name.</summary>
   Public Enum EOperation
      EOPNone = 0
      EOPFirstEntry = 1
      EOPFee = 2
      EOPGoods = 3
      EOPSmartPurchase = 4
      EOPSmartSubscribe = 5
      EOPPayment = 10
      EOPReservedForCancelFee = 20
      EOPReservedForCancelGoods = 21
      EOPReservedForCancelSPurchase = 22
      EOPReservedForCancelSSubscribe = 23
      EOTransactionZ = 30
   End Enum
End Class
