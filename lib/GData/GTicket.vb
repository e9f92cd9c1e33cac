''' <summary>
''' A ticket of a company (table Ticket): its product, customer type and validity unit codes, the
''' permission it gives at the gates (kind and number of units), deposit, and how its validity
''' ends. The usages and prices it is sold with per price group are in table PriceGroupTicket.
''' </summary>
Public Class GTicket
   Public CompanyCode As New GBString
   Public Code As New GBString
   Public Label As New GBString
   Public ProductType_Code As New GBString
   Public CustomerType_Code As New GBString
   Public Unit_CompanyCode As New GBString
   Public Unit_Code As New GBString
   Public PermissionType As GDeclaration.ETicketPermissionType
   Public PermissionNumberOfUnits As New GBLong
   Public DepositAllowed As New GBBoolean
   Public ValidityDateType As GDeclaration.EValidityDateMode
   Public Duration As New GBLong
   Public DurationUnit As GDeclaration.ERefUnit
   Public WithoutUsage As New GBBoolean
   Public EndSeason As New GBBoolean
   Public ValidityDate As New GBDate
   Public MinUnit As Short
   Public TaxCode As New GBString

   Private Const Columns As String = "t.CompanyCode, t.Code, t.Label, t.ProductType_Code, t.CustomerType_Code, t.Unit_CompanyCode, t.Unit_Code, t.PermissionType, t.PermissionNumberOfUnits, t.DepositAllowed, t.ValidityDateType, t.Duration, t.DurationUnit, t.WithoutUsage, t.EndSeason, t.ValidityDate, t.MinUnit, t.TaxCode"

   ''' <summary>Loads the first ticket that the condition (on Ticket t) selects; False when none.</summary>
   Friend Function Load(ByVal Condition As String, ByVal ParamArray Values() As Object) As Boolean
      Dim rs As GMDBResultSet = Nothing
      If GDGlobal.GD.MDB.ExecuteQueryWithParameters("SELECT " & Columns & " FROM Ticket t WHERE " & Condition, rs, Values) = False Then Return False
      If rs.EOF Then Return False
      CompanyCode.Value = CStr(rs.rdoColumns("CompanyCode").Value)
      Code.Value = CStr(rs.rdoColumns("Code").Value)
      Label.Value = CStr(rs.rdoColumns("Label").Value)
      ProductType_Code.Value = CStr(rs.rdoColumns("ProductType_Code").Value)
      CustomerType_Code.Value = CStr(rs.rdoColumns("CustomerType_Code").Value)
      Unit_CompanyCode.Value = CStr(rs.rdoColumns("Unit_CompanyCode").Value)
      Unit_Code.Value = CStr(rs.rdoColumns("Unit_Code").Value)
      PermissionType = CType(CInt(rs.rdoColumns("PermissionType").Value), GDeclaration.ETicketPermissionType)
      If Not IsDBNull(rs.rdoColumns("PermissionNumberOfUnits").Value) Then PermissionNumberOfUnits.Value = CInt(rs.rdoColumns("PermissionNumberOfUnits").Value)
      DepositAllowed.Value = CInt(rs.rdoColumns("DepositAllowed").Value) <> 0
      ValidityDateType = CType(CInt(rs.rdoColumns("ValidityDateType").Value), GDeclaration.EValidityDateMode)
      If Not IsDBNull(rs.rdoColumns("Duration").Value) Then Duration.Value = CInt(rs.rdoColumns("Duration").Value)
      DurationUnit = CType(CInt(rs.rdoColumns("DurationUnit").Value), GDeclaration.ERefUnit)
      WithoutUsage.Value = CInt(rs.rdoColumns("WithoutUsage").Value) <> 0
      EndSeason.Value = CInt(rs.rdoColumns("EndSeason").Value) <> 0
      If Not IsDBNull(rs.rdoColumns("ValidityDate").Value) Then ValidityDate.Value = CDate(rs.rdoColumns("ValidityDate").Value)
      MinUnit = CShort(rs.rdoColumns("MinUnit").Value)
      TaxCode.Value = If(IsDBNull(rs.rdoColumns("TaxCode").Value), "", CStr(rs.rdoColumns("TaxCode").Value))
      rs.Close()
      Return True
   End Function

   ''' <summary>
   ''' The reload tickets for this ticket's permission in the price group: tickets marked IsReload
   ''' with the same permission type, one item per usage sold (Code, usage as Suffix, Label).
   ''' </summary>
   Public Function GetReloadTicketsHSH2(ByVal PriceGroup As GPriceGroup, ByVal CashDeskModelCode As String) As GItemList
      Dim Items As New GItemList(False, False)
      Dim rs As GMDBResultSet = Nothing
      If GDGlobal.GD.MDB.ExecuteQueryWithParameters("SELECT t.Code, p.Usage, t.Label FROM Ticket t JOIN PriceGroupTicket p ON p.TicketCompanyCode = t.CompanyCode AND p.TicketCode = t.Code WHERE t.CompanyCode = ? AND t.PermissionType = ? AND t.IsReload <> 0 AND p.PriceGroupCompanyCode = ? AND p.PriceGroupCode = ? ORDER BY t.Code, p.Usage", rs, CompanyCode.Value, CInt(PermissionType), PriceGroup.CompanyCode.Value, PriceGroup.Code.Value) = False Then Return Items
      While Not rs.EOF
         Items.Add(New GItem(CStr(rs.rdoColumns("Code").Value), CStr(rs.rdoColumns("Usage").Value), CStr(rs.rdoColumns("Label").Value)))
         rs.MoveNext()
      End While
      rs.Close()
      Return Items
   End Function

   ''' <summary>
   ''' What a used-up permission of this type costs afterwards: with a negative remaining credit,
   ''' the price group's pay-later ticket (IsPayLater) of the same permission type, for as many
   ''' units as were overused, at its unit price. Nothing when credit is left or no such ticket.
   ''' </summary>
   Public Function GetPaylaterDataHSH2(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef NumberOfUnits As Integer, ByRef Amount As GBDouble) As GTicketCodeUsage
      If RemainingCredit >= 0 Then Return Nothing
      Dim rs As GMDBResultSet = Nothing
      If GDGlobal.GD.MDB.ExecuteQueryWithParameters("SELECT t.Code, p.Usage, p.Price FROM Ticket t JOIN PriceGroupTicket p ON p.TicketCompanyCode = t.CompanyCode AND p.TicketCode = t.Code WHERE t.CompanyCode = ? AND t.PermissionType = ? AND t.IsPayLater <> 0 AND p.PriceGroupCompanyCode = ? AND p.PriceGroupCode = ? ORDER BY p.Usage", rs, CompanyCode.Value, CInt(PermissionType), PriceGroup.CompanyCode.Value, PriceGroup.Code.Value) = False Then Return Nothing
      If rs.EOF Then Return Nothing
      NumberOfUnits = -RemainingCredit
      Amount.Value = CDbl(rs.rdoColumns("Price").Value) * NumberOfUnits
      Dim Result As New GTicketCodeUsage(CompanyCode.Value, CStr(rs.rdoColumns("Code").Value) & CStr(rs.rdoColumns("Usage").Value))
      rs.Close()
      Return Result
   End Function
   ''' <summary>
   ''' The last moment the ticket, bought for Usage units from StartDate, is valid: the season's end for an
   ''' end-of-season ticket, its fixed date, its duration, or Usage times its validity unit.
   ''' </summary>
   Public Function CalculateStopValidityDateInPG(ByVal PriceGroup As GPriceGroup, ByVal StartDate As GBDate, ByVal Usage As Short, ByRef EndDate As GBDate) As Boolean
      Dim Interval As String = "", Count As Integer
      If EndSeason.Value Then
         EndDate.Value = GDGlobal.GD.GDConfig.EndDate.EndOfDay
         Return True
      End If
      Select Case ValidityDateType
         Case GDeclaration.EValidityDateMode.EVDTDate
            EndDate.Value = ValidityDate.EndOfDay
            Return True
         Case GDeclaration.EValidityDateMode.EVDTDuration
            If Not GDGlobal.GD.UnitRefInterval(DurationUnit, Interval) Then Return False
            Count = CInt(Duration.Value)
         Case Else
            Dim Unit As New GUnit
            If Not GDGlobal.GD.FindUnit(Unit_CompanyCode, Unit_Code, Unit) OrElse Not GDGlobal.GD.UnitRefInterval(Unit.RefUnit, Interval) Then Return False
            Count = CInt(Unit.NumberOfRefUnit.Value) * Math.Max(1, CInt(Usage))
      End Select
      EndDate.Value = DateAdd(Interval, Count, StartDate.Value.Date).AddSeconds(-1)
      Return True
   End Function
End Class
