Public Class GDeclaration
   ''' <summary>The table an order object works on: the orders themselves.</summary>
   Public Enum EOrderWorkTable
      EOWTOrder = 0
   End Enum
End Class
