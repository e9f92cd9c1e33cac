''' <summary>A client's membership of a family (table Member).</summary>
Public Class GMember
   Inherits GData.GDataObject

   Public Client_Code As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public FamilyChef As New GBasic.GBBoolean
   Public FamilyLink_ListCode As New GBasic.GBString
   Public Family_Code As New GBasic.GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "Member"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"CompanyCode", "Family_Code", "Client_Code"}
      End Get
   End Property
   ''' <summary>Update, given the family the member leaves (Nothing: it stays in its family).</summary>
   Public Overloads Function Update(ByVal GCommit As Boolean, ByVal OldFamily As Object) As Boolean
      Return Update(GCommit)
   End Function

End Class
