' Maintains builder records in the Builder table and turns a builder's ordered items into a text
' value for an import field. IsDeleteValid lists the import columns that use a builder and lets
' the user confirm, before Delete removes the column links, the items and the builder row in one
' transaction. BuildValue walks Builder.ItemList, which must already be set, appending each item's
' piece and stopping at the first failure; GetPartialValue cuts a piece down to the item's
' character range and DayAdd shifts today's date. Find keeps its result set in a field until
' CloseResult is called.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Friend Class GMBuilder
	
    ''' <summary>
    ''' Holds the set opened by Find, which Find does not close; CloseResult releases it.
    ''' </summary>
    Private result As GBasic.GMDBResultSet

    Public Function IsDeleteValid(ByVal Builder As GBuilder) As Boolean

        Dim b As Boolean
        Dim DeleteList As Microsoft.VisualBasic.Collection
        Dim ColImp As GColImp
        Dim GDeleteList As GUI.GDeleteList

        DeleteList = New VB.Collection
        GDeleteList = New GUI.GDeleteList
        ColImp = New GColImp

        IsDeleteValid = True

        ' Each import column whose builder is this one adds an entry naming its line code and its
        ' column number in two digits, so column 3 shows as 03.
        b = GGlobal.MColImp.FindFirstColImpUsingBuilder(Builder, ColImp)
        Do While b
            DeleteList.Add(GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONLine, True) & " " & ColImp.Line_Code.Value & " - " & GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONColImp, True) & " " & VB6.Format(ColImp.NumOrder, "00"))
            b = GGlobal.MColImp.FindNextColImpUsingBuilder(ColImp)
        Loop

        ' With no dependent column the delete is allowed without asking; otherwise the answer is
        ' True only when the user closes the list with OK.
        If DeleteList.Count > 0 Then
            GDeleteList.EnableDelete = True
            GDeleteList.ObjectCode = Builder.Code.Value
            IsDeleteValid = UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDeleteList(GDeleteList, DeleteList) = Windows.Forms.DialogResult.OK
        End If

    End Function

    Public Sub CloseResult()
        result.Close()
    End Sub

    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Builder As GBuilder) As Boolean

        Dim Query As String
        Dim result As GBasic.GMDBResultSet
        Dim nRow As Integer
        Dim b As Boolean

        result = Nothing

        Query = "SELECT CompanyCode, Code, Label, Comment"
        Query = Query & " FROM Builder WHERE Code" & Code.VBtoSQLEgal
        Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
        ' Exactly one matching row is needed; the set is kept in the field whatever the outcome
        ' and is not closed here.
        b = GGlobal.MDB.ExecuteQueryWithResult(Query, result, nRow) And (nRow = 1)
        Me.result = result

        If b Then
            InitWithResult(result, Builder)
        End If

        Find = b

    End Function

    Public Function AddNew(ByVal Builder As GBuilder, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim Query As String

        b = True

        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' Writes the builder row only; its items are written by
            ' GMBuilderItem.SaveAllItemFromBuilder.
            Query = "INSERT INTO Builder (CompanyCode,Code,Label,Comment)"
            Query = Query & "VALUES (" & Builder.CompanyCode.VBtoSQL
            Query = Query & "," & Builder.Code.VBtoSQL
            Query = Query & "," & Builder.Label.VBtoSQL
            Query = Query & "," & Builder.Comment.VBtoSQL
            Query = Query & ")"
            b = GGlobal.MDB.ExecuteQuery(Query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        AddNew = b

    End Function

    Public Function Update(ByVal Builder As GBuilder, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim UpdateQuery As String

        b = True

        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' Only Label and Comment change; the key pair Code and CompanyCode selects the row.
            UpdateQuery = "UPDATE Builder SET Label=" & Builder.Label.VBtoSQL
            UpdateQuery = UpdateQuery & ",Comment=" & Builder.Comment.VBtoSQL
            UpdateQuery = UpdateQuery & " WHERE Code" & Builder.Code.VBtoSQLEgal
            UpdateQuery = UpdateQuery & " AND CompanyCode" & Builder.CompanyCode.VBtoSQLEgal
            b = GGlobal.MDB.ExecuteQuery(UpdateQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        Update = b

    End Function

    Public Function Delete(ByVal Builder As GBuilder, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim Query As String

        b = True
        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If


        'si le regroupement est utilisé en inclusion dans un champ
        'effacer cette inclusion
        If b Then
            ' Column links that point at this builder are cleared first, then its items, then the
            ' builder row; each step passes False so all three share one transaction, and a
            ' failure skips the remaining steps.
            b = GGlobal.MColImp.UnlinkAllColImpFromBuilder(Builder, False)
        End If


        If b Then
            'supprimer tous les éléments de construction
            b = GGlobal.MBuilderItem.DeleteAllItemFromBuilder(Builder, False)
        End If

        If b Then
            'supprimer regroupement
            Query = "DELETE FROM Builder WHERE Code" & Builder.Code.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & Builder.CompanyCode.VBtoSQLEgal
            b = GGlobal.MDB.ExecuteQuery(Query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        Delete = b

    End Function

    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Builder As GBuilder)

        Builder.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        Builder.Code.SQLToVB(result.rdoColumns("Code").Value)
        Builder.Label.SQLToVB(result.rdoColumns("Label").Value)
        Builder.Comment.SQLToVB(result.rdoColumns("Comment").Value)

    End Sub

    Public Function BuildValue(ByRef Builder As GBuilder, ByRef Line As GLine, ByRef CurField As GColImp) As Boolean
        Dim BuilderItem As GBuilderItem
        Dim File As GBasic.GBasicFile
        Dim b As Boolean
        Dim BValue As String
        Dim BPartialValue As String
        Dim ColImp As GColImp
        File = New GBasic.GBasicFile
        BValue = ""
        BPartialValue = ""

        b = True

        ' An empty item list returns True without touching CurField; otherwise CurField.Value
        ' receives the joined pieces only when every item succeeds, so a failure leaves the field
        ' unchanged.
        If Builder.ItemList.Count > 0 Then

            ' Items are taken in list order, which GMBuilderItem loads by NumOrder; BPartialValue
            ' is reused across items, so each case appends it only when its own call succeeded.
            For	Each BuilderItem In Builder.ItemList
                Select Case BuilderItem.ItemType
                    Case GDeclaration.EBuilderItemType.EBITPaymentOrderCode
                        ' The four code cases ask GWGlobal for a new code, passing the item's
                        ' ConstValue as the argument, and append the returned text.
                        b = GWGlobal.GetNewPaymentOrderCode(BuilderItem.ConstValue, BPartialValue)
                        If b Then BValue = BValue & BPartialValue
                    Case GDeclaration.EBuilderItemType.EBITFamilyCode
                        b = GWGlobal.GetNewFamilyCode(BuilderItem.ConstValue, BPartialValue)
                        If b Then BValue = BValue & BPartialValue

                    Case GDeclaration.EBuilderItemType.EBITOrderCode

                        b = GWGlobal.GetNewOrderCode(BuilderItem.ConstValue, BPartialValue)
                        If b Then BValue = BValue & BPartialValue

                    Case GDeclaration.EBuilderItemType.EBITClientCode

                        b = GWGlobal.GetNewClientCode(BuilderItem.ConstValue, BPartialValue)
                        If b Then BValue = BValue & BPartialValue

                    Case GDeclaration.EBuilderItemType.EBITFieldLinked

                        ' Uses the value already extracted for the field being built, cut to the
                        ' item's range.
                        BValue = BValue & GetPartialValue(BuilderItem, CurField.ExtractedValue.Value)

                    Case GDeclaration.EBuilderItemType.EBITFieldX

                        ' For this type CounterValue is an index into the line's column list, not
                        ' a counter; a missing list or an index not below Count records an error
                        ' with the field number and stops the build.
                        b = Not (Line.ColImpList Is Nothing)
                        If b Then b = (BuilderItem.CounterValue < Line.ColImpList.Count)
                        If b Then
                            ColImp = Line.ColImpList.Item(BuilderItem.CounterValue)
                            BValue = BValue & GetPartialValue(BuilderItem, ColImp.ExtractedValue.Value)
                        Else
                            GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrInvalidBuildingField, True), GBasic.GDeclaration.EErrorLevel.NoError, "GMBuilder", "BuildValue", GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPFieldNumber, True) & "=" & BuilderItem.CounterValue)
                        End If
                    Case GDeclaration.EBuilderItemType.EBITCounter
                        ' Formats the current counter and stores CounterValue plus CounterStep in
                        ' NextCounterValue, leaving CounterValue unchanged; with value 5 and step
                        ' 2 the piece is 5 formatted and the next value is 7.
                        b = BuilderItem.FormatValue(CStr(BuilderItem.CounterValue), BPartialValue)
                        If b Then
                            BValue = BValue & BPartialValue
                            BuilderItem.NextCounterValue = BuilderItem.CounterValue + BuilderItem.CounterStep
                        End If
                    Case GDeclaration.EBuilderItemType.EBITConstValue
                        BValue = BValue & BuilderItem.ConstValue.Value
                    Case GDeclaration.EBuilderItemType.EBITNow
                        Dim Today As Date
                        Today = Now
                        b = True
                        ' Here CounterStep is a day offset: -1 gives the day before, and 0 skips
                        ' DayAdd and keeps the current moment.
                        If BuilderItem.CounterStep <> 0 Then
                            b = DayAdd(BuilderItem.CounterStep, Today, Today)
                        End If
                        If b Then
                            ' The date passes through CStr first, so FormatValue receives the text
                            ' form of the date and time.
                            b = BuilderItem.FormatValue(CStr(Today), BPartialValue)
                        End If
                        If b Then
                            BValue = BValue & BPartialValue
                        End If
                    Case GDeclaration.EBuilderItemType.EBITFilePrefix
                        ' Takes the prefix of the file currently being processed, as reported by
                        ' GWGlobal, cut to the item's range.
                        File.Path = GWGlobal.GetCurrentFilePath()
                        BValue = BValue & GetPartialValue(BuilderItem, File.GetPrefix())
                    Case Else
                        ' An unknown item type fails the whole build and records an error message.
                        b = False
                        GGlobal.GGIMPI.Error.InitWithString("Type de construction non géré", GBasic.GDeclaration.EErrorLevel.NoError, "GMBuilder", "BuildValue")
                End Select
                If Not b Then Exit For
            Next BuilderItem
            If b Then
                CurField.Value.Value = BValue
            End If

        End If

        BuildValue = b

    End Function

    Private Function DayAdd(ByVal Offset As Integer, ByVal DValue As Date, ByRef DResult As Date) As Boolean
        ' DateAdd raises an error when the shifted date is out of range; the handler records it
        ' with the offset and returns False instead of letting it propagate.
        On Error GoTo ErrDayValid
        DResult = DateAdd(Microsoft.VisualBasic.DateInterval.Day, Offset, DValue)
        DayAdd = True
        Exit Function

ErrDayValid:
        Call GGlobal.GGIMPI.Error.InitWithString("Erreur de décalage de date", GBasic.GDeclaration.EErrorLevel.NoError, "GMBuilder", "DayAdd", CStr(Offset))
        DayAdd = False

    End Function

    Private Function GetPartialValue(ByRef builderItem As GBuilderItem, ByVal Value As String) As String

        Dim ResultValue As String

        ResultValue = Value

        ' The value comes back whole when the three range settings sum to zero or the value is
        ' empty. Otherwise, for ABCDEFG: FirstPartial 3 with LastPartial and NbPartial both 0
        ' gives CDEFG; NbPartial -2 gives the last two characters, FG; FirstPartial 2 with
        ' NbPartial 3 gives BCD. LastPartial only enters the sums that choose the branch.
        If (builderItem.FirstPartial + builderItem.LastPartial + builderItem.NbPartial <> 0) And (ResultValue <> "") Then

            If (builderItem.LastPartial + builderItem.NbPartial = 0) Then
                ResultValue = VB.Mid(Value, builderItem.FirstPartial)
            ElseIf builderItem.NbPartial < 0 Then
                ResultValue = VB.Right(Value, System.Math.Abs(builderItem.NbPartial))
            Else
                ResultValue = VB.Mid(Value, builderItem.FirstPartial, builderItem.NbPartial)
            End If

        End If

        GetPartialValue = ResultValue

    End Function

End Class
