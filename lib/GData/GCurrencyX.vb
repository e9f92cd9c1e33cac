''' <summary>The main currency of the business database (table TCurrency): its code, format and rounding.</summary>
Public Class GCurrencyX
   Inherits GDataObject

   Public CompanyCode As New GBasic.GBString
   Public Code As New GBasic.GBString
   Public CurrencyFormat As String = "0.00"
   Public Decimals As Short = 2
   Public Main As New GBasic.GBBoolean

   ''' <summary>The amount written in the currency's format.</summary>
   Public Function FormatCurr(ByVal Amount As Double) As String
      Return Format(RoundCurrencyPrecision(Amount), CurrencyFormat)
   End Function

   ''' <summary>The amount rounded to the currency's decimals.</summary>
   Public Function RoundCurrencyPrecision(ByVal Amount As Double) As Double
      Return Math.Round(Amount, Decimals, MidpointRounding.AwayFromZero)
   End Function

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "TCurrency"
      End Get
   End Property
End Class
