''' <summary>A company's client settings (table CConfig): the info lists used for causes, countries, families and orders.</summary>
Public Class GCConfigX
   Inherits GData.GDataObject

   Public CompanyCode As New GBasic.GBString
   Public InfoListCause As New GBasic.GBString
   Public InfoListCountry As New GBasic.GBString
   Public FamilyLinkList As New GBasic.GBString
   Public FamilyTypeList As New GBasic.GBString
   Public OrderSourceList As New GBasic.GBString
   Public OrderStatusList As New GBasic.GBString

   ''' <summary>
   ''' The parameter shadows the field of the same name, so FindBy gets the argument, not the
   ''' object's current CompanyCode.
   ''' </summary>
   Public Function Find(ByVal CompanyCode As GBasic.GBString) As Boolean
      Return FindBy("CompanyCode", CompanyCode)
   End Function

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "CConfig"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         ' One settings row per company, keyed by CompanyCode alone.
         Return New String() {"CompanyCode"}
      End Get
   End Property
End Class
