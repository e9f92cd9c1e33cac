''' <summary>
''' Describes a builder: company code, code, label, comment and an ordered list of GBuilderItem
''' parts in ItemList. Storage and loading of parts go through MBuilder and MBuilderItem, which
''' receive this object, and GColImp.BuildValue passes a builder to MBuilder.BuildValue.
''' IsValidPathBuilder checks each part for use in a path and records an error on the first one that
''' fails.
''' </summary>
Friend Class GBuilder

    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarComment As New GBasic.GBString

    ''' <summary>
    ''' Public field, so callers may replace the whole list; Clone and IsValidPathBuilder read
    ''' whatever list is here at the time.
    ''' </summary>
    Public ItemList As New GCollectionGBuilderItem

    Public Function Clone() As GBuilder
        Dim obj As New GBuilder
        Dim item As GBuilderItem

        item = New GBuilderItem
        With obj
            .CompanyCode.Value = CompanyCode.Value

            .Code.Value = Code.Value
            .Label.Value = Label.Value
            .Comment.Value = Comment.Value


            ' Parts are cloned one by one into a new collection in the same order but added
            ' without keys, so key lookups on the copy's list find nothing. When ItemList is
            ' Nothing the copy keeps the empty list from its own field initializer.
            If Not ItemList Is Nothing Then
                obj.ItemList = New GCollectionGBuilderItem

                For Each item In ItemList

                    obj.ItemList.Add(item.Clone)

                Next
            End If


        End With

        Clone = obj


    End Function

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)


            ' Keeps the passed wrapper itself, while Code and Label copy only its Value into this
            ' builder's own wrapper.
            mvarCompanyCode = Value


        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)


            mvarCode.Value = Value.Value


        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)


            mvarLabel.Value = Value.Value


        End Set
    End Property

    Public Property Comment() As GBasic.GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As GBasic.GBString)


            mvarComment = Value


        End Set
    End Property

    Public Function Find(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString) As Boolean

        Find = MBuilder.Find(CompanyCode, Code, Me)

    End Function


    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = MBuilder.AddNew(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = MBuilder.Update(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = MBuilder.Delete(Me, GCommit)
    End Function

    Public Function GetAllItem() As Boolean
        GetAllItem = MBuilderItem.GetAllItemFromBuilder(Me)

    End Function


    Public Function SaveAllItem(ByRef GCommit As Boolean) As Boolean
        SaveAllItem = MBuilderItem.SaveAllItemFromBuilder(Me, GCommit)

    End Function

    Public Function IsValidPathBuilder() As Boolean

        Dim Item As GBuilderItem
        Dim SItemType As String
        Dim Valid As Boolean


        SItemType = ""
        Valid = False

        ' Stops at the first part that fails and keeps its type text for the error detail.
        For Each Item In ItemList

            Valid = Item.IsValidPathBuilderItem

            If Not Valid Then

                SItemType = MMessage.FindMessage(EGGIMPDomain.EGGIMPDBuilderItemType, Item.ItemType)

                Exit For
            End If

        Next


        ' An empty ItemList also ends here: the loop never runs, Valid stays False and the detail
        ' is the code alone. For code B1 whose second part fails with type text X, the detail
        ' reads B1:X.
        If Not Valid Then
            GBInit(GGIMPI, MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrInvalidPathBuilder), GDeclaration.EErrorLevel.ELError, "GBuilder", "IsValidPathBuilder", Code.Value & IIf(SItemType = "", "", ":" & SItemType))
        End If

        IsValidPathBuilder = Valid


    End Function

    Public Sub Show()

        Dim fBuilder As New frmBuilder

        fBuilder.Init(Me)
        fBuilder.ShowDialog()
        fBuilder.Dispose()

    End Sub

    Public Sub Show(ByVal frmMain As System.Windows.Forms.Form)


        Dim lTop As Integer
        lTop = frmMain.Top
        frmMain.Top = -500000
        Me.Show()
        frmMain.Top = lTop


    End Sub

End Class
