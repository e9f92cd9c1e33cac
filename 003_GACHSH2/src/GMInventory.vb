''' <summary>
''' Builds an inventory view of a ticket product from a product filter. GetProductView sends a
''' request with the company, the ticket code with the usage appended, and the contract customer and
''' price group codes. It pairs that request with a placeholder response. It returns a product view
''' only when GMEncodeCancel.CheckControlData accepts the pair, and IsProductDeposit and
''' IsProductControlled both depend on that one call. GetDTAProductProperties separately fills a
''' keyed collection of "HS2-" properties describing the product, its validity end date and entries
''' found for the ticket's company, using TranslateUnit to turn interval codes into end-date unit
''' keys.
''' </summary>
Friend Class GMInventory
  Private m_AC As GACHSH2.GAccessControlHSH2

  Public Sub New(ByVal AccessControl As GACHSH2.GAccessControlHSH2)
    m_AC = AccessControl
  End Sub

  ''' <summary>
  ''' Returns Nothing whenever CheckControlData rejects the request; the duration fields are filled
  ''' before that check, so callers only see them when it passes.
  ''' </summary>
  Public Function GetProductView(ByVal Filter As GSDControl.GProductFilter) As GSDControl.GProductView
    Dim Request As GDevice.GRequest
    Dim Response As GDevice.GRTicketCode
    Dim ProductView As GSDControl.GProductView

    Request = New GDevice.GRequest
    Request.CompanyCode.Value = Filter.Ticket.CompanyCode.Value
    ' Ticket code and usage count are joined as text, so code "ABC" with usage 3 gives "ABC3";
    ' GetDTAProductProperties builds its HS2-Product value the same way.
    Request.TicketCode.Value = Filter.Ticket.Code.Value & Filter.TicketUsage.ToString
    ' A missing contract customer or price group is sent as an empty code rather than left unset.
    If Filter.ContractCustomer Is Nothing Then
      Request.ContractCustomerCode.Value = ""
    Else
      Request.ContractCustomerCode.Value = Filter.ContractCustomer.Code.Value
    End If
    If Filter.PriceGroup Is Nothing Then
      Request.PriceGroupCode.Value = ""
    Else
      Request.PriceGroupCode.Value = Filter.PriceGroup.Code.Value
    End If

    ' The response only echoes the request's ticket code, with start and end validity both set to
    ' the current time and zero units, so the check works on these placeholder values.
    Response = New GDevice.GRTicketCode
    Response.TicketCode = Request.TicketCode.Value
    Response.StartValidity = Now
    Response.EndValidity = Now
    Response.NumberOfUnit = 0

    ProductView = New GSDControl.GProductView
    ProductView.IsDepotAllowed = Filter.Ticket.DepositAllowed.Value
    ' Refund, point and time-ticket permissions take their duration from the ticket's
    ' PermissionNumberOfUnits, as days, points and hours respectively; every other type counts
    ' trips and uses the filter's usage number as the duration.
    Select Case Filter.Ticket.PermissionType
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionRefunds
        ProductView.DurationType = GSDControl.GDeclaration.ELawControl.ELCDays
        ProductView.Duration = Filter.Ticket.PermissionNumberOfUnits.Value
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionPoints
        ProductView.DurationType = GSDControl.GDeclaration.ELawControl.ELCPoints
        ProductView.Duration = Filter.Ticket.PermissionNumberOfUnits.Value
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets
        ProductView.DurationType = GSDControl.GDeclaration.ELawControl.ELCHours
        ProductView.Duration = Filter.Ticket.PermissionNumberOfUnits.Value
      Case Else
        ProductView.DurationType = GSDControl.GDeclaration.ELawControl.ELCTrips
        ProductView.Duration = Filter.TicketUsage
    End Select

    If GMEncodeCancel.CheckControlData(Request, Response) Then
      GetProductView = ProductView
    Else
      GetProductView = Nothing
    End If
  End Function

  ''' <summary>
  ''' False both when the product view is refused and when the view disallows deposit.
  ''' </summary>
  Public Function IsProductDeposit(ByVal Filter As GSDControl.GProductFilter) As Boolean
    Dim ProductView As GSDControl.GProductView

    ProductView = GetProductView(Filter)
    If Not (ProductView Is Nothing) Then
      IsProductDeposit = ProductView.IsDepotAllowed
    Else
      IsProductDeposit = False
    End If
  End Function

  ''' <summary>
  ''' A product counts as controlled exactly when GetProductView returns a view, that is when the
  ''' control data check passes.
  ''' </summary>
  Public Function IsProductControlled(ByVal Filter As GSDControl.GProductFilter) As Boolean
    If (GetProductView(Filter) Is Nothing) Then
      IsProductControlled = False
    Else
      IsProductControlled = True
    End If
  End Function

  ''' <summary>
  ''' Replaces ProductProperties with a new collection. Returns False only for an unknown validity
  ''' date type, after recording an error, and the collection then holds just the properties added
  ''' before that point. Otherwise returns True.
  ''' </summary>
  Public Function GetDTAProductProperties(ByVal Filter As GSDControl.GProductFilter, ByRef ProductProperties As GSDControl.GCollectionDTAProperty) As Boolean

    Dim G7ItemList As List(Of GSDControl.GACHS2G7Data) = Nothing
    Dim G7 As New GSDControl.GACHS2G7Data
    ' The ticket's company code is the key for every lookup below and is also embedded in the
    ' additional attribute keys.
    Dim DGKey As New GBasic.GBString(Filter.Ticket.CompanyCode.Value)
    Dim ProductProperty As GSDControl.GDTAProperty
    Dim Found As Boolean
    Dim EndDateUnitValue As String = ""
    Dim EndDateUnitNumber As Double = 0

    ProductProperties = New GSDControl.GCollectionDTAProperty
    ProductProperty = New GSDControl.GDTAProperty("HS2-Product", Filter.Ticket.Code.Value & CStr(Filter.TicketUsage))
    ProductProperties.Add(ProductProperty, ProductProperty.Key)
    ProductProperty = New GSDControl.GDTAProperty("HS2-ActiveSeasonCode", GGlobal.GB.ActiveSeasonCode)
    ProductProperties.Add(ProductProperty, ProductProperty.Key)

    ' Without a price group no price group property is added. An exact price group entry is tried
    ' first, then the "*" wildcard. Either match writes the filter's own code, never "*".
    If Not Filter.PriceGroup Is Nothing Then
      Found = G7.Find(DGKey, "Price_Group", Filter.PriceGroup.Code.Value)
      If Not Found Then
        Found = G7.Find(DGKey, "Price_Group", "*")
      End If
      If Found Then
        ProductProperty = New GSDControl.GDTAProperty("HS2-Price_Group", Filter.PriceGroup.Code.Value)
        ProductProperties.Add(ProductProperty, ProductProperty.Key)
      End If
    End If

    ' Product_Category and Validity_Category carry the raw codes, while Product_Type and
    ' Validity_Type append the usage number, so unit code "D" with usage 2 gives a Validity_Type
    ' of "D2".
    ProductProperty = New GSDControl.GDTAProperty("HS2-Product_Category", Filter.Ticket.ProductType_Code.Value)
    ProductProperties.Add(ProductProperty, ProductProperty.Key)
    ProductProperty = New GSDControl.GDTAProperty("HS2-Validity_Type", Filter.Ticket.Unit_Code.Value & CStr(Filter.TicketUsage))
    ProductProperties.Add(ProductProperty, ProductProperty.Key)
    ProductProperty = New GSDControl.GDTAProperty("HS2-Validity_Category", Filter.Ticket.Unit_Code.Value)
    ProductProperties.Add(ProductProperty, ProductProperty.Key)
    ProductProperty = New GSDControl.GDTAProperty("HS2-Person_Category", Filter.Ticket.CustomerType_Code.Value)
    ProductProperties.Add(ProductProperty, ProductProperty.Key)
    ProductProperty = New GSDControl.GDTAProperty("HS2-Product_Type", Filter.Ticket.ProductType_Code.Value & CStr(Filter.TicketUsage))
    ProductProperties.Add(ProductProperty, ProductProperty.Key)

    ' A null unit count adds no permission property; otherwise only refund, point and time-ticket
    ' permissions add one, under DAYS, POINTS or TIMETICKETPERIOD.
    If Not Filter.Ticket.PermissionNumberOfUnits.LongIsNull Then
      Select Case Filter.Ticket.PermissionType
        Case GData.GDeclaration.ETicketPermissionType.ETPermissionRefunds
          ProductProperty = New GSDControl.GDTAProperty("HS2-DAYS", Filter.Ticket.PermissionNumberOfUnits.Value.ToString)
          ProductProperties.Add(ProductProperty, ProductProperty.Key)
        Case GData.GDeclaration.ETicketPermissionType.ETPermissionPoints
          ProductProperty = New GSDControl.GDTAProperty("HS2-POINTS", Filter.Ticket.PermissionNumberOfUnits.Value.ToString)
          ProductProperties.Add(ProductProperty, ProductProperty.Key)
        Case GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets
          ProductProperty = New GSDControl.GDTAProperty("HS2-TIMETICKETPERIOD", Filter.Ticket.PermissionNumberOfUnits.Value.ToString)
          ProductProperties.Add(ProductProperty, ProductProperty.Key)
      End Select
    End If

    ' Each valid case writes an EndDate-Type. Unit and duration modes are "Composed", with a
    ' number and a unit, while date mode is "Fixed", with an ISO 8601 date value.
    Select Case Filter.Ticket.ValidityDateType
      Case GData.GDeclaration.EValidityDateMode.EVDTUnit
        Dim Unit As New GData.GUnit

        ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-Type", "HS2-EndDate-Type-Composed")
        ProductProperties.Add(ProductProperty, ProductProperty.Key)
        GGlobal.GD.FindUnit(Filter.Ticket.Unit_CompanyCode, Filter.Ticket.Unit_Code, Unit)
        ' The end-date number is the usage times the unit's reference unit count, so usage 2 on a
        ' unit of 7 reference units gives 14; the unit key comes from the reference unit's
        ' interval code.
        EndDateUnitNumber = CDbl(Filter.TicketUsage) * Unit.NumberOfRefUnit.Value
        ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-UnitNumber", EndDateUnitNumber.ToString)
        ProductProperties.Add(ProductProperty, ProductProperty.Key)
        GGlobal.GD.UnitRefInterval(Unit.RefUnit, EndDateUnitValue)
        ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-Unit", TranslateUnit(EndDateUnitValue))
        ProductProperties.Add(ProductProperty, ProductProperty.Key)

      Case GData.GDeclaration.EValidityDateMode.EVDTDuration
        ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-Type", "HS2-EndDate-Type-Composed")
        ProductProperties.Add(ProductProperty, ProductProperty.Key)
        ' A ticket without usage keeps its configured duration unchanged; otherwise the duration
        ' is scaled by the usage, so duration 3 with usage 4 gives 12.
        If Filter.Ticket.WithoutUsage.Value Then
          ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-UnitNumber", CDbl(Filter.Ticket.Duration.Value).ToString)
        Else
          EndDateUnitNumber = CDbl(Filter.TicketUsage) * Filter.Ticket.Duration.Value
          ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-UnitNumber", EndDateUnitNumber.ToString)
        End If
        ProductProperties.Add(ProductProperty, ProductProperty.Key)
        GGlobal.GD.UnitRefInterval(Filter.Ticket.DurationUnit, EndDateUnitValue)
        ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-Unit", TranslateUnit(EndDateUnitValue))
        ProductProperties.Add(ProductProperty, ProductProperty.Key)

      Case GData.GDeclaration.EValidityDateMode.EVDTDate
        ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-Type", "HS2-EndDate-Type-Fixed")
        ProductProperties.Add(ProductProperty, ProductProperty.Key)
        ' An end-of-season ticket takes the configured end date instead of its own validity date.
        Dim EndDate As New GBasic.GBDate(CDate(IIf(Filter.Ticket.EndSeason.Value, GGlobal.GD.GDConfig.EndDate.Value, Filter.Ticket.ValidityDate.Value)))
        ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-Value", EndDate.ConvertToISO8601Date)
        ProductProperties.Add(ProductProperty, ProductProperty.Key)

      Case Else
        GGlobal.GB.Error.InitWithString("Invalid ValidityDateType", GBasic.GDeclaration.EErrorLevel.EELError, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Filter.Ticket.CompanyCode.Value & "-" & Filter.Ticket.Code.Value, "", 0, "")
        GetDTAProductProperties = False
        Exit Function

    End Select

    ' The deposit end date comes from the configured end date for every validity mode that reaches
    ' this point.
    ProductProperty = New GSDControl.GDTAProperty("HS2-EndDate-Deposit-Value", GGlobal.GD.GDConfig.EndDate.ConvertToISO8601Date)
    ProductProperties.Add(ProductProperty, ProductProperty.Key)

    ' A "*" code is added under the plain B2B_Customer key and ends the loop, so entries after it
    ' are skipped. Each code before it gets its own key suffixed with the code, for example
    ' "HS2-B2B_Customer-K1".
    Found = GSDControl.GACHS2G7Data.FindAllData(DGKey, "B2B_Customer", G7ItemList)
    If Found And Not G7ItemList Is Nothing AndAlso G7ItemList.Count > 0 Then
      For Each G7 In G7ItemList
        If G7.G7Code.Value = "*" Then
          ProductProperty = New GSDControl.GDTAProperty("HS2-B2B_Customer", G7.G7Code.Value)
          ProductProperties.Add(ProductProperty, ProductProperty.Key)
          Exit For
        Else
          ProductProperty = New GSDControl.GDTAProperty("HS2-B2B_Customer" & "-" & G7.G7Code.Value, G7.G7Code.Value)
          ProductProperties.Add(ProductProperty, ProductProperty.Key)
        End If
      Next G7
    End If

    Found = GSDControl.GACHS2G7Data.FindAllData(DGKey, "Additional_Attribute", G7ItemList)
    If Found And Not G7ItemList Is Nothing AndAlso G7ItemList.Count > 0 Then
      Dim DtaPropertyType As String
      Dim DtaSplit() As String

      For Each G7 In G7ItemList
        ' A category of the form "Type-Code" is turned into the key "HS2-Type-<company>-Code"; any
        ' other category is simply prefixed with "HS2-".
        DtaSplit = G7.G7Category.Value.Split("-"c)
        If DtaSplit.Length = 2 Then
          'G7Category = DTA property type - CCode
          DtaPropertyType = "HS2-" & DtaSplit(0) & "-" & DGKey.Value & "-" & DtaSplit(1)
        Else
          DtaPropertyType = "HS2-" & G7.G7Category.Value
        End If

        ' Entries whose category is exactly Additional_Attribute are added with the value
        ' "company-code". Entries in other categories are added with the bare code only when no
        ' item exists yet under the derived DtaPropertyType key.
        If G7.G7Category.Value = "Additional_Attribute" Then
          ProductProperty = New GSDControl.GDTAProperty("HS2-" & G7.G7Category.Value & "-" & DGKey.Value & "-" & G7.G7Code.Value, DGKey.Value & "-" & G7.G7Code.Value)
          ProductProperties.Add(ProductProperty, ProductProperty.Key)
        ElseIf Not ProductProperties.ExistItem(DtaPropertyType) Then
          ProductProperty = New GSDControl.GDTAProperty("HS2-" & G7.G7Category.Value & "-" & DGKey.Value & "-" & G7.G7Code.Value, G7.G7Code.Value)
          ProductProperties.Add(ProductProperty, ProductProperty.Key)
        End If
      Next G7
    End If

    GetDTAProductProperties = True
  End Function

  ''' <summary>
  ''' "s" and "n" both map to the "-n" key, "ww" maps to "-w" and "yyyy" maps to "-y"; any code not
  ''' listed falls back to the day key.
  ''' </summary>
  Private Function TranslateUnit(ByVal DGUnit As String) As String
    Select Case DGUnit
      Case "s", "n"
        TranslateUnit = "HS2-EndDate-Unit-n"
      Case "h"
        TranslateUnit = "HS2-EndDate-Unit-h"
      Case "d"
        TranslateUnit = "HS2-EndDate-Unit-d"
      Case "ww"
        TranslateUnit = "HS2-EndDate-Unit-w"
      Case "m"
        TranslateUnit = "HS2-EndDate-Unit-m"
      Case "yyyy"
        TranslateUnit = "HS2-EndDate-Unit-y"
      Case Else
        TranslateUnit = "HS2-EndDate-Unit-d"
    End Select
  End Function

End Class
