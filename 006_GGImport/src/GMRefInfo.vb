' Keeps an in-memory table of reference-information descriptors, one per ERefInfoCode, and builds
' the SQL that lists the values a user can pick for them. InitRefInfo fills the keyed collection.
' Find copies a single entry out by code. GetListFromTypeImp and GetListForTranslation filter the
' table and pass each clone through InsertRefInfo to produce a list sorted by label. GetListQuery
' works apart from the table: it maps a code to a SELECT returning SCode and SLabel columns, most
' of them scoped to the cashier's company, and sets the component argument to the GD global
' whenever it produces a query.
Option Strict Off
Option Explicit On
Friend Class GMRefInfo
    ''' <summary>
    ''' Keyed by the decimal text of the code (CStr of the code), so AddNewRefInfo and Find must
    ''' build their keys the same way.
    ''' </summary>
    Private RefInfos As GCollectionGRefInfo

    Public Sub New()
        ' Starts empty: until InitRefInfo runs, Find returns False and both list builders return
        ' no entries.
        RefInfos = New GCollectionGRefInfo
    End Sub

    ''' <summary>
    ''' Registers each known code with its data type, length, flag mask and translatability. Codes
    ''' 49, 52 and 56 are not registered, so Find reports them as not found. Each flag must fit in a
    ''' Short because AddNewRefInfo narrows it with CShort; 32767 is the largest value used. Calling
    ''' this more than once would try to add the same keys again.
    ''' </summary>
    Public Sub InitRefInfo()
        AddNewRefInfo(1, 0, 0, 32767, False)
        AddNewRefInfo(2, 0, 0, 32767, False)
        ' A flag with several bits set, such as 258 = 256 + 2, puts the entry in the
        ' GetListFromTypeImp result for either single-bit type, 256 or 2.
        AddNewRefInfo(3, 0, 5, 258, True)
        AddNewRefInfo(4, 0, 32, 2, False)
        AddNewRefInfo(5, 0, 50, 2, False)
        AddNewRefInfo(6, 0, 50, 2, False)
        AddNewRefInfo(7, 0, 10, 2, False)
        AddNewRefInfo(8, 0, 32, 2, False)
        AddNewRefInfo(9, 0, 32, 2, True)
        AddNewRefInfo(10, 0, 32, 2, False)
        AddNewRefInfo(11, 0, 20, 2, False)
        AddNewRefInfo(12, 0, 20, 2, False)
        AddNewRefInfo(13, 0, 64, 2, False)
        AddNewRefInfo(14, 0, 64, 2, False)
        AddNewRefInfo(15, 0, 5, 2, False)
        AddNewRefInfo(16, 0, 5, 2, True)
        AddNewRefInfo(17, 0, 5, 2, False)
        AddNewRefInfo(18, 0, 5, 2, False)
        AddNewRefInfo(19, 0, 5, 2, True)
        AddNewRefInfo(20, 0, 32, 2, False)
        AddNewRefInfo(21, 0, 32, 2, False)
        ' Every entry with a nonzero data type, like this one, is registered with length 0.
        AddNewRefInfo(22, 3, 0, 2, True)
        AddNewRefInfo(23, 0, 5, 12, False)
        AddNewRefInfo(24, 0, 64, 4, False)
        AddNewRefInfo(25, 0, 64, 8, False)
        AddNewRefInfo(26, 0, 64, 8, False)
        AddNewRefInfo(27, 0, 9, 22865, True)
        AddNewRefInfo(28, 0, 32, 1, False)
        AddNewRefInfo(29, 0, 32, 1, False)
        AddNewRefInfo(30, 0, 1, 1, True)
        AddNewRefInfo(31, 2, 0, 1, False)
        AddNewRefInfo(32, 3, 0, 1, True)
        AddNewRefInfo(33, 0, 50, 1, False)
        AddNewRefInfo(34, 0, 50, 1, False)
        AddNewRefInfo(35, 0, 50, 1, False)
        AddNewRefInfo(36, 0, 50, 1, False)
        AddNewRefInfo(37, 0, 10, 1, False)
        AddNewRefInfo(38, 0, 32, 1, False)
        AddNewRefInfo(39, 0, 5, 1, True)
        AddNewRefInfo(40, 0, 5, 1, False)
        AddNewRefInfo(41, 0, 20, 1, False)
        AddNewRefInfo(42, 0, 20, 1, False)
        AddNewRefInfo(43, 0, 20, 1, False)
        AddNewRefInfo(44, 0, 64, 1, False)
        AddNewRefInfo(45, 0, 5, 1, False)
        AddNewRefInfo(46, 0, 64, 1, False)
        AddNewRefInfo(47, 0, 128, 1, False)
        AddNewRefInfo(48, 0, 5, 1, False)
        AddNewRefInfo(50, 0, 5, 1, False)
        AddNewRefInfo(51, 0, 5, 2048, True)
        AddNewRefInfo(53, 0, 5, 1, False)
        AddNewRefInfo(54, 3, 0, 1, True)
        AddNewRefInfo(55, 0, 15, 22609, False)
        AddNewRefInfo(57, 3, 0, 1, True)
        AddNewRefInfo(58, 0, 32, 16, False)
        AddNewRefInfo(59, 2, 0, 16, False)
        AddNewRefInfo(60, 3, 0, 16, True)
        AddNewRefInfo(61, 2, 0, 16, False)
        AddNewRefInfo(62, 0, 5, 16, True)
        AddNewRefInfo(63, 2, 0, 16, False)
        AddNewRefInfo(64, 0, 9, 96, True)
        AddNewRefInfo(65, 0, 32, 32, False)
        AddNewRefInfo(66, 0, 5, 32, True)
        AddNewRefInfo(67, 0, 15, 96, False)
        AddNewRefInfo(68, 3, 0, 32, True)
        AddNewRefInfo(69, 3, 0, 64, True)
        AddNewRefInfo(70, 0, 5, 64, True)
        AddNewRefInfo(71, 0, 5, 2, True)
        AddNewRefInfo(72, 1, 0, 4352, False)
        AddNewRefInfo(73, 1, 0, 4352, False)
        AddNewRefInfo(74, 0, 7, 4352, True)
        AddNewRefInfo(75, 1, 0, 4352, False)
        AddNewRefInfo(76, 1, 0, 256, False)
        AddNewRefInfo(77, 0, 5, 256, True)
        AddNewRefInfo(78, 0, 5, 4352, True)
        AddNewRefInfo(79, 0, 50, 256, False)
        AddNewRefInfo(80, 0, 5, 4352, False)
        AddNewRefInfo(81, 1, 0, 4352, False)
        AddNewRefInfo(82, 1, 0, 4352, False)
        AddNewRefInfo(83, 2, 0, 4352, False)
        AddNewRefInfo(84, 2, 0, 4352, False)
        AddNewRefInfo(85, 0, 14, 6400, False)
        AddNewRefInfo(86, 2, 0, 256, False)
        AddNewRefInfo(87, 1, 0, 256, True)
        AddNewRefInfo(88, 0, 5, 128, True)
        AddNewRefInfo(89, 0, 5, 128, True)
        AddNewRefInfo(90, 0, 5, 256, True)
        AddNewRefInfo(91, 0, 32, 14080, False)
        AddNewRefInfo(92, 0, 5, 9728, True)
        AddNewRefInfo(93, 0, 128, 9728, False)
        AddNewRefInfo(94, 3, 0, 512, True)
        AddNewRefInfo(95, 0, 255, 256, False)
        AddNewRefInfo(96, 0, 255, 256, False)
        AddNewRefInfo(97, 0, 255, 2048, False)
        AddNewRefInfo(98, 0, 64, 6144, False)
        AddNewRefInfo(99, 2, 0, 2048, False)
        AddNewRefInfo(100, 3, 0, 2048, True)
        AddNewRefInfo(101, 0, 32, 2048, False)
        AddNewRefInfo(102, 0, 32, 2048, False)
        AddNewRefInfo(103, 0, 32, 2048, False)
        AddNewRefInfo(104, 0, 32, 2048, False)
        AddNewRefInfo(105, 0, 32, 2048, False)
        AddNewRefInfo(106, 0, 5, 2048, True)
        AddNewRefInfo(107, 2, 0, 2048, False)
        AddNewRefInfo(108, 0, 7, 4352, False)
        AddNewRefInfo(109, 1, 0, 16, False)
        AddNewRefInfo(110, 1, 0, 16, False)
        AddNewRefInfo(111, 0, 5, 16, False)
        AddNewRefInfo(112, 0, 5, 2048, True)
        AddNewRefInfo(113, 0, 5, 2048, True)
        AddNewRefInfo(114, 3, 0, 4352, True)
        AddNewRefInfo(115, 0, 255, 256, False)
        AddNewRefInfo(116, 0, 255, 256, False)
        AddNewRefInfo(117, 2, 0, 128, False)
        AddNewRefInfo(118, 0, 255, 4096, False)
        AddNewRefInfo(119, 1, 0, 2, True)
        AddNewRefInfo(120, 0, 14, 16384, False)
        AddNewRefInfo(121, 0, 5, 16384, True)
        AddNewRefInfo(122, 0, 1, 16384, False)
        AddNewRefInfo(123, 2, 0, 16384, False)
        AddNewRefInfo(124, 0, 255, 16384, False)
        AddNewRefInfo(125, 1, 0, 16384, False)
        AddNewRefInfo(126, 0, 5, 16384, True)
        AddNewRefInfo(127, 0, 34, 16384, False)
        AddNewRefInfo(128, 0, 32, 2, False)
        AddNewRefInfo(129, 0, 32, 2, False)
        AddNewRefInfo(130, 0, 50, 2, False)
        AddNewRefInfo(131, 0, 50, 2, False)
        AddNewRefInfo(132, 0, 50, 2, False)
        AddNewRefInfo(133, 0, 10, 2, False)
        AddNewRefInfo(134, 0, 32, 2, False)
        AddNewRefInfo(135, 0, 32, 2, False)
        AddNewRefInfo(136, 0, 20, 2, False)
        AddNewRefInfo(137, 0, 20, 2, False)
        AddNewRefInfo(138, 0, 64, 2, False)
        AddNewRefInfo(139, 3, 0, 1, True)
        AddNewRefInfo(140, 3, 0, 1, True)
    End Sub

    ''' <summary>
    ''' Returns an empty string, and leaves component untouched, for any code not handled below and
    ''' for the configuration-driven lists whose configured list code is empty, so callers must test
    ''' for an empty result. Every query returned exposes SCode (the trimmed code) and SLabel (the
    ''' code followed by its label or name).
    ''' </summary>
    Public Function GetListQuery(ByVal RefInfoCode As ERefInfoCode, ByRef component As Object) As String
        Dim vRetStr As String = ""
        Dim InfoListCode As New GBasic.GBString

        Select Case RefInfoCode
            Case ERefInfoCode.ERI_Ticket_FullCode
                ' SCode joins the code with MinUnit, converted to text by the SQL converter for
                ' the current database type, so each code/unit pair gets its own value. In SLabel,
                ' MinUnit is padded with three spaces and cut to its first three characters, which
                ' gives it a fixed width before the label.
                vRetStr = "SELECT ltrim(rtrim(Code)) + " & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "MinUnit")
                vRetStr = vRetStr & " as SCode, ltrim(rtrim(Code)) + left(" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "MinUnit")
                vRetStr = vRetStr & " + '   ',3) + +ltrim(rtrim(Label)) as SLabel"
                vRetStr = vRetStr & " FROM Ticket"
                ' The fragment from VBtoSQLEgal is appended directly after the column name,
                ' limiting rows to the company code held on GGIMPI.Cashier.
                vRetStr = vRetStr & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
                vRetStr = vRetStr & " ORDER BY Code,MinUnit"
                component = GDataGDGlobal_definst.GD
            Case ERefInfoCode.ERI_SMI_Code
                vRetStr = "SELECT ltrim(rtrim(Code)) as SCode,Code+' '+ltrim(rtrim(Label)) as SLabel"
                vRetStr = vRetStr & " FROM MoreInfo"
                vRetStr = vRetStr & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
                vRetStr = vRetStr & " ORDER BY Code"
                component = GDataGDGlobal_definst.GD
            Case ERefInfoCode.ERI_Order_SaleCashDeskModel, ERefInfoCode.ERI_SCS_CashDeskModelCode
                vRetStr = "SELECT ltrim(rtrim(Code)) as SCode, Code+' '+Label as SLabel"
                vRetStr = vRetStr & " FROM CashDeskModel"
                vRetStr = vRetStr & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
                vRetStr = vRetStr & " ORDER BY Code"
                component = GDataGDGlobal_definst.GD
            Case ERefInfoCode.ERI_SCS_UserCode
                vRetStr = "SELECT ltrim(rtrim(Code)) as SCode, Code+' '+ltrim(rtrim(Name)) as SLabel"
                vRetStr = vRetStr & " FROM Cashier"
                vRetStr = vRetStr & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
                vRetStr = vRetStr & " ORDER BY Code"
                component = GDataGDGlobal_definst.GD
            ' Currency and payment-type lists are not filtered by company, unlike the other tables
            ' here.
            Case ERefInfoCode.ERI_SO_CurrencyCode, ERefInfoCode.ERI_PORD_CurrencyCode
                vRetStr = "SELECT ltrim(rtrim(Code)) as SCode, Code +' '+ltrim(rtrim(Label)) as SLabel"
                vRetStr = vRetStr & " FROM TCurrency "
                vRetStr = vRetStr & " ORDER BY Code"
                component = GDataGDGlobal_definst.GD
            Case ERefInfoCode.ERI_SO_PaymentTypeCode, ERefInfoCode.ERI_PORD_PaymentTypeCode
                vRetStr = "SELECT ltrim(rtrim(Code)) as SCode, Code +' '+Label as SLabel"
                vRetStr = vRetStr & " FROM PaymentType"
                vRetStr = vRetStr & " ORDER BY Code"
                component = GDataGDGlobal_definst.GD
            Case ERefInfoCode.ERI_SO_PriceGroupCode
                vRetStr = "SELECT ltrim(rtrim(Code)) AS SCode, Code+' '+ltrim(rtrim(Label)) AS SLabel"
                vRetStr = vRetStr & " FROM PriceGroup"
                vRetStr = vRetStr & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
                ' Leaves out the reserved price group by appending the VBtoSQLDiff fragment of
                ' GD.ReservedPriceGroup.
                vRetStr = vRetStr & " AND Code" & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff
                vRetStr = vRetStr & " ORDER BY Code"
                component = GDataGDGlobal_definst.GD
            ' Fixed info-list codes are read from InfoListItem through GetInfoListQuery.
            Case ERefInfoCode.ERI_CC_CustomerType
                InfoListCode.Value = "CCTYP"
                vRetStr = GetInfoListQuery(InfoListCode)
                component = GDataGDGlobal_definst.GD
            Case ERefInfoCode.ERI_CC_Code
                vRetStr = "SELECT ltrim(rtrim(Code)) as SCode,Code+' '+Name as SLabel"
                vRetStr = vRetStr & " FROM ContractCustomer"
                vRetStr = vRetStr & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
                vRetStr = vRetStr & " ORDER BY Code"
                component = GDataGDGlobal_definst.GD
            Case ERefInfoCode.ERI_CC_AccountCode
                vRetStr = "SELECT ltrim(rtrim(Code)) as SCode,Code+' '+Label as SLabel"
                vRetStr = vRetStr & " FROM Account"
                vRetStr = vRetStr & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
                vRetStr = vRetStr & " ORDER BY Code"
                component = GDataGDGlobal_definst.GD
            Case ERefInfoCode.ERI_CC_Nationality
                InfoListCode.Value = "NAT"
                vRetStr = GetInfoListQuery(InfoListCode)
                component = GDataGDGlobal_definst.GD
            ' These lists take their list code from a client configuration setting. When that
            ' setting is empty, no query is built and the empty string is returned.
            Case ERefInfoCode.ERI_BH_CauseListCode
                If GGCLientGGCGlobal_definst.GGC.CConfig.InfoListCause.Value <> "" Then
                    vRetStr = GetInfoListQuery(GGCLientGGCGlobal_definst.GGC.CConfig.InfoListCause)
                    component = GDataGDGlobal_definst.GD
                End If
            Case ERefInfoCode.ERI_FMY_TypeListCode
                If GGCLientGGCGlobal_definst.GGC.CConfig.FamilyTypeList.Value <> "" Then
                    vRetStr = GetInfoListQuery(GGCLientGGCGlobal_definst.GGC.CConfig.FamilyTypeList)
                    component = GDataGDGlobal_definst.GD
                End If
            Case ERefInfoCode.ERI_MBR_LinkListCode
                If GGCLientGGCGlobal_definst.GGC.CConfig.FamilyLinkList.Value <> "" Then
                    vRetStr = GetInfoListQuery(GGCLientGGCGlobal_definst.GGC.CConfig.FamilyLinkList)
                    component = GDataGDGlobal_definst.GD
                End If
            Case ERefInfoCode.ERI_CLI_CountryCode
                If GGCLientGGCGlobal_definst.GGC.CConfig.InfoListCountry.Value <> "" Then
                    vRetStr = GetInfoListQuery(GGCLientGGCGlobal_definst.GGC.CConfig.InfoListCountry)
                    component = GDataGDGlobal_definst.GD
                End If
            Case ERefInfoCode.ERI_Order_OrderSource
                If GGCLientGGCGlobal_definst.GGC.CConfig.OrderSourceList.Value <> "" Then
                    vRetStr = GetInfoListQuery(GGCLientGGCGlobal_definst.GGC.CConfig.OrderSourceList)
                    component = GDataGDGlobal_definst.GD
                End If
            Case ERefInfoCode.ERI_Order_Status
                If GGCLientGGCGlobal_definst.GGC.CConfig.OrderStatusList.Value <> "" Then
                    vRetStr = GetInfoListQuery(GGCLientGGCGlobal_definst.GGC.CConfig.OrderStatusList)
                    component = GDataGDGlobal_definst.GD
                End If
        End Select

        GetListQuery = vRetStr
    End Function

    ''' <summary>
    ''' Builds the InfoListItem query for one list code within the cashier's company. Its
    ''' SCode/SLabel shape matches the direct queries in GetListQuery, so callers can handle both
    ''' kinds alike.
    ''' </summary>
    Private Function GetInfoListQuery(ByRef InfoListCode As GBasic.GBString) As String
        Dim vRetStr As String

        vRetStr = "SELECT ltrim(rtrim(Code)) as SCode,Code+' '+Label as SLabel" & " FROM InfoListItem" & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal & " AND InfoList_Code" & InfoListCode.VBtoSQLEgal & " ORDER BY Code"
        GetInfoListQuery = vRetStr
    End Function

    ''' <summary>
    ''' The parameter order (code, type, length, flag, translatable) differs from the GRefInfo
    ''' constructor, which takes the flag before the length. The label is fetched once here from
    ''' MMsg, and the entry is stored under CStr(Code).
    ''' </summary>
    Private Function AddNewRefInfo(ByVal Code As Short, ByVal DataType As Byte, ByVal DataLength As Byte, ByVal Flag As Integer, ByVal Translatable As Boolean) As Boolean

        RefInfos.Add(New GRefInfo(CType(Code, ERefInfoCode), CType(DataType, EDataType), CShort(Flag), DataLength, Translatable, MMsg.GetRefInfoLabel(CType(Code, ERefInfoCode), False)), CStr(Code))
    End Function

    ''' <summary>
    ''' Copies the stored entry's fields into the caller's RefInfo instead of handing back the
    ''' stored object, so later changes the caller makes leave the table unchanged. RefInfo must
    ''' already be an instance, since its members are assigned. When the code is not registered, the
    ''' method returns False and leaves RefInfo as it was.
    ''' </summary>
    Public Function Find(ByVal Code As ERefInfoCode, ByRef RefInfo As GRefInfo) As Boolean

        Dim tmpRefInfo As GRefInfo

        If RefInfos.ExistItem(CStr(Code)) Then
            tmpRefInfo = RefInfos.Item(CStr(Code))
            With RefInfo
                .Code = tmpRefInfo.Code
                .DataType = tmpRefInfo.DataType
                .Flag = tmpRefInfo.Flag
                .Translatable = tmpRefInfo.Translatable
                .Length = tmpRefInfo.Length
                .Label = tmpRefInfo.Label
            End With

            Find = True
        Else
            Find = False
        End If


    End Function

    ''' <summary>
    ''' Fills List with clones of each entry whose flag contains all bits of TypeImp, sorted by
    ''' label. For example, with TypeImp = 256, flag 4352 (4096 + 256) gives 4352 And 256 = 256 and
    ''' is included, while flag 2048 gives 0 and is skipped. List should be empty on entry, because
    ''' the sentinel added first must be item 1 for the final Remove(1).
    ''' </summary>
    Public Sub GetListFromTypeImp(ByVal TypeImp As EImportType, ByRef List As GCollectionGRefInfo)

        Dim tmpRefInfo As GRefInfo
        Dim tmpRefInfoClone As GRefInfo

        ' A blank sentinel at position 1 gives InsertRefInfo an item to insert after, even when
        ' the new label sorts first.
        List.Add(New GRefInfo)

        For Each tmpRefInfo In RefInfos
            If (tmpRefInfo.Flag And TypeImp) = TypeImp Then
                ' Cloning stops later edits to the returned list from changing the table.
                tmpRefInfoClone = tmpRefInfo.Clone
                InsertRefInfo(tmpRefInfoClone, List) 'Add with order by label   
            End If
        Next tmpRefInfo

        ' Drops the sentinel so that only real entries remain.
        List.Remove(1)

    End Sub

    ''' <summary>
    ''' Uses the same sentinel-and-insert scheme as GetListFromTypeImp but selects the entries
    ''' marked translatable instead of matching a flag. List should likewise be empty on entry.
    ''' </summary>
    Public Sub GetListForTranslation(ByRef List As GCollectionGRefInfo)

        Dim tmpRefInfo As GRefInfo
        Dim tmpRefInfoClone As GRefInfo

        List.Add(New GRefInfo)

        For Each tmpRefInfo In RefInfos
            If tmpRefInfo.Translatable Then
                tmpRefInfoClone = tmpRefInfo.Clone
                InsertRefInfo(tmpRefInfoClone, List) 'AddwithOrderBy
            End If
        Next tmpRefInfo

        List.Remove(1)

    End Sub

    ''' <summary>
    ''' One insertion-sort step: it scans from the last item back toward position 2, stops at the
    ''' first item whose label is smaller, and inserts right after it; reaching position 1 places
    ''' the entry just after the sentinel. Example: with [sentinel, B, D] and label C, D is not
    ''' smaller but B is, so C goes after position 2, giving [sentinel, B, C, D]. Equal labels do
    ''' not count as smaller, so a new entry lands ahead of existing entries with the same label.
    ''' </summary>
    Private Sub InsertRefInfo(ByRef RefInfo As GRefInfo, ByRef List As GCollectionGRefInfo)
        'Add RefInfo to List with order By Label

        Dim Index As Short

        ' Index is a Short, which caps the list at 32767 items.
        Index = List.Count
        Do While Index > 1
            If RefInfo.Label > List.Item(Index).Label Then
                Exit Do
            End If
            Index = Index - 1
        Loop
        List.Add(RefInfo, , , Index)

    End Sub
End Class
