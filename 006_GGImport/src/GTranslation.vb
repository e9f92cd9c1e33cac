''' <summary>
''' In-memory form of one translation: company, code, label, reference-info type and comment, plus
''' an ItemList of value pairs that stays Nothing until FindAllItem loads it. Finding, saving and
''' translating are delegated to GGlobal.MTranslation, which receives this object to fill or write,
''' and item loading goes through GGlobal.MTranslationItem. Show opens a modal editor form,
''' optionally moving the main window out of sight while it is open.
''' </summary>
Friend Class GTranslation
    
    ' Attributes Table
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarRefInfo_Code As Short
    Private mvarComment As New GBasic.GBString
    
    ' Attributes Pseudo
    Public ItemList As GCollectionGTranslationItem
    
    
    ''' <summary>
    ''' Scalar values go into the clone's own GBString objects. The item list is copied element by
    ''' element, keyed by Val, only when it has been loaded.
    ''' </summary>
    Public Function Clone() As GTranslation
        Dim Other As GTranslation
        Other = New GTranslation
        With Other
            .CompanyCode.Value = CompanyCode.Value
            .Code.Value = Code.Value
            .Label.Value = Label.Value
            .RefInfo_Code = RefInfo_Code
            .Comment.Value = Comment.Value
        End With
        If Not ItemList Is Nothing Then
            Other.ItemList = New GCollectionGTranslationItem
            Dim Element As GTranslationItem
            
            For Each Element In ItemList
                Other.ItemList.Add(Element.Clone, Element.Val.Value)
            Next Element
        End If
        Clone = Other
    End Function
    Public Property CompanyCode As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            ' CompanyCode and Comment replace the stored object, while Code and Label copy the
            ' Value into the existing one, so only the first two end up shared with the caller's
            ' object.
            mvarCompanyCode = value
        End Set
    End Property
    Public Property Code As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCode.Value = value.Value
        End Set
    End Property
    Public Property Label As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarLabel.Value = value.Value
        End Set
    End Property
    Public Property RefInfo_Code() As GDeclaration.ERefInfoCode
        Get
            RefInfo_Code = mvarRefInfo_Code
        End Get
        Set(ByVal Value As GDeclaration.ERefInfoCode)
            mvarRefInfo_Code = Value
        End Set
    End Property
    Public Property Comment As GBasic.GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarComment = value
        End Set
    End Property
    
    Public Function Find(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString) As Boolean
        Find = GGlobal.MTranslation.Find(CompanyCode, Code, Me)
    End Function
    
    Public Function Translate(ByRef Val As String, ByRef ValTrans As String) As Boolean
        Translate = GGlobal.MTranslation.Translate(Me, Val, ValTrans)
    End Function
    ''' <summary>
    ''' An existing list is reused, and the loaded items are added to whatever it already holds.
    ''' </summary>
    Public Function FindAllItem() As Boolean
        If ItemList Is Nothing Then
            ItemList = New GCollectionGTranslationItem
        End If
        FindAllItem = GGlobal.MTranslationItem.GetAllItemFromTranslation(Me, ItemList)
    End Function
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MTranslation.AddNew(Me, GCommit)
    End Function
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = GGlobal.MTranslation.Update(Me, GCommit)
    End Function
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = GGlobal.MTranslation.Delete(Me, GCommit)
    End Function
    
    Public Sub Show()
        Dim Form As New frmTranslation
        
        Form.Init(Me)
        Form.ShowDialog()
        Form.Dispose()
    End Sub
    ''' <summary>
    ''' While the modal editor is open, the main window is moved far off screen by setting Top to
    ''' -500000, and its original Top is restored afterwards.
    ''' </summary>
    Public Sub Show(ByVal frmMain As System.Windows.Forms.Form)
        
        Dim OldVal As Integer
        
        OldVal = frmMain.Top
        frmMain.Top = -500000
        Show()
        
        frmMain.Top = OldVal
    End Sub
End Class
