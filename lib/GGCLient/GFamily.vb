''' <summary>A family of clients (table Family).</summary>
Public Class GFamily
   Inherits GData.GDataObject

   ''' <summary>
   ''' FindLastFamilyCodeInDB reads the number after a leading cash desk code here.
   ''' </summary>
   Public Code As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   ''' <summary>
   ''' The external reference that FindFamilyFromRef searches by.
   ''' </summary>
   Public FExternalRef As New GBasic.GBString
   Public FamilyType_ListCode As New GBasic.GBString
   Public Label As New GBasic.GBString
   Public Mailing As New GBasic.GBBoolean

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "Family"
      End Get
   End Property

   ''' <summary>Deletes the family, and first its members when WithMembers.</summary>
   Public Overloads Function Delete(ByVal WithMembers As Boolean, ByVal GCommit As Boolean) As Boolean
      ' Members are deleted first, on GData's connection; if their delete fails, the method
      ' returns False before the family row is touched.
      If WithMembers AndAlso Not GData.GDGlobal.GD.MDB.ExecuteQuery("DELETE FROM Member WHERE CompanyCode=? AND Family_Code=?", CompanyCode.Value, Code.Value) Then Return False
      Return Delete(GCommit)
   End Function
End Class
