''' <summary>A date value with its SQL literal forms; an unset date (Date.MinValue) is NULL in SQL.</summary>
Public Class GBDate
   Public Value As Date

   Public Sub New()
   End Sub

   Public Sub New(ByVal Value As Date)
      Me.Value = Value
   End Sub

   Private Function Literal(ByVal BaseType As EBaseType, ByVal SqlServerFormat As String, ByVal IsoFormat As String) As String
      If Value = Date.MinValue Then Return "NULL"
      Return "'" & Value.ToString(If(BaseType = EBaseType.SQLServer, SqlServerFormat, IsoFormat), Globalization.CultureInfo.InvariantCulture) & "'"
   End Function

   Public Function DateVBtoSQL(ByVal BaseType As EBaseType) As String
      Return Literal(BaseType, "yyyyMMdd", "yyyy-MM-dd")
   End Function

   Public Function DateTimeVBtoSQL(ByVal BaseType As EBaseType) As String
      Return Literal(BaseType, "yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm:ss")
   End Function

   Public Sub SetDateNull()
      Value = Date.MinValue
   End Sub

   ''' <summary>The date as the user reads it (short date of the current culture); "" when unset.</summary>
   Public Function DateFormatString() As String
      Return If(Value = Date.MinValue, "", Value.ToString("d"))
   End Function

   Public Function DateTimeFormatString() As String
      Return If(Value = Date.MinValue, "", Value.ToString("G"))
   End Function

   Private Shared Function DateOf(ByVal d As Object) As Date
      If TypeOf d Is GBDate Then Return CType(d, GBDate).Value
      Return CDate(d)
   End Function

   Public Function IsSupOrEgalTo(ByVal Other As Object) As Boolean
      Return Value.Date >= DateOf(Other).Date
   End Function

   Public Function IsInfOrEgalTo(ByVal Other As Object) As Boolean
      Return Value.Date <= DateOf(Other).Date
   End Function

   ''' <summary>The date in s, read as written in the culture (the current culture when empty).</summary>
   Public Shared Function StringToDate(ByVal s As String, ByVal CultureName As String) As Date
      Dim c As Globalization.CultureInfo = If(String.IsNullOrEmpty(CultureName), Globalization.CultureInfo.CurrentCulture, New Globalization.CultureInfo(CultureName))
      Return Date.Parse(s.Trim(), c)
   End Function

   Public Function DateIsNull() As Boolean
      Return Value = Date.MinValue
   End Function

   Public Function StartOfDay() As Date
      Return Value.Date
   End Function
   ''' <summary>The date and time as yyyyMMddHHmmssfff; an unset date stands for the present moment.</summary>
   Public ReadOnly Property DateTimeFormatStringDB As String
      Get
         Return If(Value = Date.MinValue, Now, Value).ToString("yyyyMMddHHmmssfff", Globalization.CultureInfo.InvariantCulture)
      End Get
   End Property

   Public Function IsEgalTo(ByVal Other As GBDate) As Boolean
      Return Other IsNot Nothing AndAlso Value = Other.Value
   End Function

   ''' <summary>The last second of the value's day.</summary>
   Public ReadOnly Property EndOfDay As Date
      Get
         Return Value.Date.AddDays(1).AddSeconds(-1)
      End Get
   End Property

   Public Function ConvertToISO8601Date() As String
      Return Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
   End Function

   Public Shared Function StartOfDay(ByVal Value As Date) As Date
      Return Value.Date
   End Function

   ''' <summary>The day of DateValue at the time of day of TimeValue.</summary>
   Public Shared Function AddTime(ByVal DateValue As Date, ByVal TimeValue As Date) As Date
      Return DateValue.Date.Add(TimeValue.TimeOfDay)
   End Function
End Class
