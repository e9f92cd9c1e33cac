''' <summary>
''' A permission of a ticket (data carrier) as HS2 keeps it: its UPID
''' ("season-company-cashdesk-control-n"), its TS properties and, in answers, its state (blocked,
''' used, credit) and its transactions. The GetG7* members read the cash-desk data back out of
''' the UPID and the TS properties.
''' </summary>
Public Class GPermission
  ''' <summary>
  ''' UPIdPart splits this on hyphens: for "S1-10-003-1500-1", GetG7OSS gives "S1",
  ''' GetG7CashDeskCode gives "003" and GetG7TicketId gives 1500.
  ''' </summary>
  Public UPId As String = ""
  Public TSPropertyList As New List(Of GTSProperty)
  Public Transactions As New List(Of GTransaction)
  Public Blocked As Boolean
  Public bKnownTicketUsage As Boolean
  Public PermissionUsed As Boolean
  Public LastDate As New GBasic.GBDate
  Public CreditPurchased As Integer
  Public CreditUsed As Integer

  ''' <summary>
  ''' Each cursor is shared by its First/Next pair, so two loops over the same list at the same time
  ''' disturb each other.
  ''' </summary>
  Private m_TSIndex As Integer
  Private m_TransactionIndex As Integer

  Public Class HS2MoreInfoProperty
    Public Code As String
    Public CompanyCode As String
    Public Value As String
  End Class

  Public Sub AddTSProperty(ByVal TSProperty As GTSProperty)
    TSPropertyList.Add(TSProperty)
  End Sub

  ''' <summary>Attaches the photo file (read when it exists) under the permission's UPID.</summary>
  Public Sub AddTSPropertyPhoto(ByVal UPId As String, ByVal PhotoFile As String)
    Dim TSProperty As New GTSProperty("PHOTO", UPId)
    ' A missing file leaves Photo as Nothing, but the property is still added. Its Id is the UPId
    ' argument, not this object's UPId field.
    If IO.File.Exists(PhotoFile) Then TSProperty.Photo = IO.File.ReadAllBytes(PhotoFile)
    TSPropertyList.Add(TSProperty)
  End Sub

  Public Function GetFirstTSProperty() As GTSProperty
    m_TSIndex = 0
    Return GetNextTSProperty()
  End Function

  Public Function GetNextTSProperty() As GTSProperty
    ' Returns Nothing past the end of the list. Calling GetNext without GetFirst continues from
    ' the last position.
    If m_TSIndex >= TSPropertyList.Count Then Return Nothing
    m_TSIndex += 1
    Return TSPropertyList(m_TSIndex - 1)
  End Function

  Public Function GetFirstTransaction() As GTransaction
    m_TransactionIndex = 0
    Return GetNextTransaction()
  End Function

  Public Function GetNextTransaction() As GTransaction
    If m_TransactionIndex >= Transactions.Count Then Return Nothing
    m_TransactionIndex += 1
    Return Transactions(m_TransactionIndex - 1)
  End Function

  Private Function FindTSProperty(ByVal TType As String) As GTSProperty
    ' Needs an exact, case-sensitive match on TType; when there are duplicates, only the first in
    ' the list counts.
    Return TSPropertyList.Find(Function(p) p.TType = TType)
  End Function

  Private Function UPIdPart(ByVal Index As Integer) As String
    Dim Parts() As String = UPId.Split("-"c)
    ' A part beyond the last hyphen gives "" rather than an exception.
    If Index < Parts.Length Then Return Parts(Index)
    Return ""
  End Function

  Public Function GetG7OSS() As String
    Return UPIdPart(0)
  End Function

  Public Function GetG7CashDeskCode() As String
    Return UPIdPart(2)
  End Function

  Public Function GetG7TicketId() As Integer
    ' Val reads leading digits and gives 0 for empty or non-numeric text, so a missing part yields
    ' ticket id 0.
    Return CInt(Val(UPIdPart(3)))
  End Function

  Public Function GetG7TicketCode() As String
    Dim Product As GTSProperty = FindTSProperty("Product")
    Return If(Product Is Nothing, "", Product.Id)
  End Function

  Public Function GetG7PriceGroupCode() As String
    Dim PriceGroup As GTSProperty = FindTSProperty("Price_Group")
    Return If(PriceGroup Is Nothing, "", PriceGroup.Id)
  End Function

  Public Sub GetG7Validity(ByRef StartValidity As Date, ByRef EndValidity As Date)
    Dim Validity As GTSProperty = FindTSProperty("VALIDITY")
    ' Without a VALIDITY property, both ByRef dates keep the caller's values, so callers should
    ' set them beforehand.
    If Validity Is Nothing Then Exit Sub
    StartValidity = Validity.From.Value
    EndValidity = Validity.TTo.Value
  End Sub

  ''' <summary>"_NONE_" stands for a sale without customer: known, with an empty code.</summary>
  Private Function GetCustomerCode(ByVal TType As String, ByRef Code As String) As Boolean
    Dim Customer As GTSProperty = FindTSProperty(TType)
    If Customer Is Nothing Then
      Code = ""
      Return False
    End If
    ' True with "" means a sale without customer, while False with "" means the property is
    ' absent, so only the return value tells them apart.
    Code = If(Customer.Id = "_NONE_", "", Customer.Id)
    Return True
  End Function

  Public Function GetG7ContractCustomerCode(ByRef Code As String) As Boolean
    Return GetCustomerCode("B2B_Customer", Code)
  End Function

  Public Function GetG7B2CCustomerCode(ByRef Code As String) As Boolean
    Return GetCustomerCode("B2C_Customer", Code)
  End Function

  ''' <summary>The "Additional_Attribute-code" properties, as more-info values of the company.</summary>
  Public Function GetMoreInfoProperties(ByVal CompanyCode As String) As HS2MoreInfoProperty()
    Dim Result As New List(Of HS2MoreInfoProperty)
    For Each TSProperty As GTSProperty In TSPropertyList
      If TSProperty.TType.StartsWith("Additional_Attribute-") Then
        ' Substring(21) drops the 21-character prefix, so "Additional_Attribute-SIZE" gives Code
        ' "SIZE".
        Result.Add(New HS2MoreInfoProperty With {.Code = TSProperty.TType.Substring(21), .CompanyCode = CompanyCode, .Value = TSProperty.Id})
      End If
    Next
    ' Returns Nothing rather than an empty array, so callers must test for Nothing.
    If Result.Count = 0 Then Return Nothing
    Return Result.ToArray
  End Function
End Class
