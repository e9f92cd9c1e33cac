''' <summary>An item of an info list (table InfoListItem).</summary>
Public Class GInfoListItem
   Inherits GDataObject

   Public Code As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public InfoList_Code As New GBasic.GBString
   Public Label As New GBasic.GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "InfoListItem"
      End Get
   End Property

   ''' <summary>
   ''' This three-part key matches the columns GGData.FindInfoListItem passes to FindBy, so an item
   ''' code is unique only within its company and list.
   ''' </summary>
   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"CompanyCode", "InfoList_Code", "Code"}
      End Get
   End Property
End Class
