''' <summary>The settings of a delete list: the object shown and whether it may be deleted while used.</summary>
Public Class GDeleteList
   Public ObjectCode As String = ""
   Public EnableDelete As Boolean
End Class
