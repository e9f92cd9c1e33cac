''' <summary>How the gates see a product: deposit allowed, duration and its kind.</summary>
Public Class GProductView
   Public IsDepotAllowed As Boolean
   Public DurationType As GDeclaration.ELawControl
   Public Duration As Integer
End Class
