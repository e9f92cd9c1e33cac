''' <summary>An info list (table InfoList): the heading of a list of choices.</summary>
Public Class GInfoList
   Inherits GDataObject

   Public Code As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public Label As New GBasic.GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "InfoList"
      End Get
   End Property
End Class
