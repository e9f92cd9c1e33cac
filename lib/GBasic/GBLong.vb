''' <summary>A whole number that may be NULL (not set).</summary>
Public Class GBLong
   Private _Value As Integer
   Private _IsNull As Boolean = True

   Public Property Value As Integer
      Get
         Return _Value
      End Get
      Set(ByVal v As Integer)
         _Value = v
         _IsNull = False
      End Set
   End Property

   Public Function LongIsNull() As Boolean
      Return _IsNull
   End Function
End Class
