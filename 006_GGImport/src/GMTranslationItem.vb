''' <summary>
''' Database access for the individual value pairs of a translation. GetAllItemFromTranslation reads
''' a translation's items, ordered by Val, into a keyed collection; GTranslation.FindAllItem calls
''' it, and GMTranslation.Translate then looks items up by Val. DeleteAllItemFromTranslation is
''' called by GMTranslation.Delete inside that method's transaction, and AddNew writes one pair,
''' converting ValTrans through its own pair of helpers instead of VBtoSQL and SQLToVB.
''' </summary>
Friend Class GMTranslationItem
    
    ''' <summary>
    ''' Builds a query over an info list's items for the cashier's company. It returns the trimmed
    ''' code as SCode and "code label" as SLabel, ordered by code.
    ''' </summary>
    Private Function GetInfoListQuery(ByVal InfoListCode As GBasic.GBString) As String
        GetInfoListQuery = "SELECT ltrim(rtrim(Code)) as SCode,Code+' '+Label as SLabel" & " FROM InfoListItem" & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal & " AND InfoList_Code" & InfoListCode.VBtoSQLEgal & " ORDER BY Code"
    End Function
    ''' <summary>
    ''' Removes all items of the translation in one statement. With GCommit False it joins the
    ''' caller's transaction, which is how Delete in GMTranslation uses it.
    ''' </summary>
    Public Function DeleteAllItemFromTranslation(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
        Dim QueryString As String
        Dim DelOK As Boolean
        
        DelOK = True
        
        If GCommit Then
            DelOK = GGlobal.MDB.BeginTransaction
        End If
        
        If DelOK Then
            QueryString = "DELETE FROM TranslationItem"
            QueryString = QueryString & " WHERE CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
            QueryString = QueryString & " AND Translation_Code" & Translation.Code.VBtoSQLEgal
            DelOK = GGlobal.MDB.ExecuteQuery(QueryString)
        End If
        
        If GCommit Then
            GGlobal.MDB.EndTransaction(DelOK)
        End If
        
        DeleteAllItemFromTranslation = DelOK
    End Function
    Public Function AddNew(ByVal TranslationItem As GTranslationItem, ByVal GCommit As Boolean) As Boolean
        Dim QueryString As String
        Dim AddOK As Boolean
        
        AddOK = True
        
        If GCommit Then
            AddOK = GGlobal.MDB.BeginTransaction
        End If
        
        If AddOK Then
            
            QueryString = "INSERT INTO TranslationItem (CompanyCode,Translation_Code,Val,ValTrans)"
            QueryString = QueryString & "VALUES (" & TranslationItem.CompanyCode.VBtoSQL
            QueryString = QueryString & "," & TranslationItem.Translation_Code.VBtoSQL
            QueryString = QueryString & "," & TranslationItem.Val.VBtoSQL
            ' ValTrans is written through VBToSQLWithPipe rather than VBtoSQL, and it is read back
            ' with SQLToVBWithoutTrim, so its text goes through a different conversion from the
            ' other columns.
            QueryString = QueryString & "," & GGlobal.VBToSQLWithPipe(TranslationItem.ValTrans)
            QueryString = QueryString & ")"
            AddOK = GGlobal.MDB.ExecuteQuery(QueryString)
            
        End If
        
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddOK)
        End If
        
        AddNew = AddOK
    End Function
    
    ''' <summary>
    ''' Items are added to the list the caller passes, keyed by Val; FindAllItem passes the
    ''' translation's own ItemList. If the query fails, the method returns False and leaves the list
    ''' unchanged.
    ''' </summary>
    Public Function GetAllItemFromTranslation(ByVal Translation As GTranslation, ByRef List As GCollectionGTranslationItem) As Boolean
        Dim result As GBasic.GMDBResultSet
        Dim QueryString As String
        Dim FindOK As Boolean
        Dim TranslationItem As GTranslationItem
        
        result = Nothing
        QueryString = "SELECT CompanyCode, Translation_Code, Val, ValTrans"
        QueryString = QueryString & " FROM TranslationItem"
        QueryString = QueryString & " WHERE CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
        QueryString = QueryString & " AND Translation_Code" & Translation.Code.VBtoSQLEgal
        QueryString = QueryString & " ORDER BY Val"
        FindOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(QueryString, result)
        
        If FindOK Then
            Do While Not result.EOF
                
                TranslationItem = New GTranslationItem
                InitWithResult(result, TranslationItem)
                ' A "<DEFAULT>" row is added with the extra position argument 1, which puts it
                ' ahead of the items already read, even though rows arrive sorted by Val. For
                ' example, with A and B already in the list, the default goes in before A. When
                ' the list is still empty it is simply added.
                If List.Count > 0 And TranslationItem.Val.Value = "<DEFAULT>" Then
                    List.Add(TranslationItem, TranslationItem.Val.Value, 1)
                Else
                    List.Add(TranslationItem, TranslationItem.Val.Value)
                End If
                result.MoveNext()
            Loop
            result.Close()
        End If
        
        GetAllItemFromTranslation = FindOK
    End Function
    
    ''' <summary>
    ''' ValTrans is assigned through SQLToVBWithoutTrim, while the key columns use SQLToVB, matching
    ''' the separate conversion used when ValTrans is written.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef TranslationItem As GTranslationItem)
        TranslationItem.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        TranslationItem.Translation_Code.SQLToVB(result.rdoColumns("Translation_Code").Value)
        TranslationItem.Val.SQLToVB(result.rdoColumns("Val").Value)
        TranslationItem.ValTrans.Value = GGlobal.SQLToVBWithoutTrim(result.rdoColumns("ValTrans").Value)
    End Sub
    
End Class
