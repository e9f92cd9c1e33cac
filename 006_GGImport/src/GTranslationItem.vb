''' <summary>
''' One pair mapping a value to its translated value, belonging to a translation identified by
''' company and translation code. Val holds either a literal value or one of the keys
''' "&lt;EMPTY&gt;" and "&lt;DEFAULT&gt;" that GMTranslation.Translate looks up. Clone copies every
''' value, Modified included, into new objects. Show opens a modal editor that also receives the
''' reference-info description and a loop flag.
''' </summary>
Friend Class GTranslationItem
    
    ' Attributes Table
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarTranslation_Code As New GBasic.GBString
    Private mvarVal As New GBasic.GBString
    Private mvarValTrans As New GBasic.GBString
    Public Modified As Boolean
    
    
    Public Function Clone() As GTranslationItem
        Dim Other As GTranslationItem
        
        Other = New GTranslationItem
        
        Other.CompanyCode.Value = CompanyCode.Value
        Other.Translation_Code.Value = Translation_Code.Value
        Other.Val.Value = Val.Value
        Other.ValTrans.Value = ValTrans.Value
        Other.Modified = Modified
        Clone = Other
    End Function
    Public Property CompanyCode As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            ' Only CompanyCode replaces the stored object with the caller's; the other setters
            ' copy the Value into the existing GBString.
            mvarCompanyCode = value
        End Set
    End Property
    Public Property Translation_Code As GBasic.GBString
        Get
            Translation_Code = mvarTranslation_Code
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarTranslation_Code.Value = value.Value
        End Set
    End Property
    Public Property Val As GBasic.GBString
        Get
            Val = mvarVal
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarVal.Value = value.Value
        End Set
    End Property
    Public Property ValTrans As GBasic.GBString
        Get
            ValTrans = mvarValTrans
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarValTrans.Value = value.Value
        End Set
    End Property
    Public Sub Show(ByRef RefInfo As GRefInfo, ByRef LoopItem As GBasic.GBBoolean)
        Dim Form As New frmTranslationItem
        Form.Init(Me, RefInfo, LoopItem)
        Form.ShowDialog()
        Form.Dispose()
    End Sub
End Class
