' Reads and writes the TaskImp rows of one import, identified by company code and import code.
' SaveAllTaskFromImport rewrites the whole set: it deletes through DeleteAllTaskImpFromImport,
' then re-inserts each task through AddNew, passing False so both steps run inside its single
' transaction. GetAllTaskImpFromImport rebuilds the import's task list in NumOrder order, filling
' each task through InitWithResult.
Option Strict Off
Option Explicit On
Friend Class GMTaskImp
	
	Dim result As GBasic.GMDBResultSet
	
	Public Sub New()
		MyBase.New()
	End Sub
	
	''' <summary>
	''' When GCommit is True, the method opens its own transaction and passes the outcome to
	''' EndTransaction; when False, it runs inside the caller's transaction. Text fields are written
	''' with VBtoSQL, numeric fields with CStr.
	''' </summary>
	Public Function AddNew(ByVal TaskImp As GTaskImp, ByVal GCommit As Boolean) As Boolean
		
		Dim Query As String
		Dim Result As Boolean
		
		Result = True
		
		If GCommit Then
			Result = MDB.BeginTransaction
		End If
		
		If Result Then
			Query = "INSERT INTO TaskImp(CompanyCode,Import_Code,TaskType,StartType,TaskValue,NumOrder)"
			Query = Query & "VALUES (" & TaskImp.CompanyCode.VBtoSQL
			Query = Query & "," & TaskImp.Import_Code.VBtoSQL
			Query = Query & "," & CStr(TaskImp.TaskType)
			Query = Query & "," & CStr(TaskImp.StartType)
			Query = Query & "," & TaskImp.TaskValue.VBtoSQL
			Query = Query & "," & CStr(TaskImp.NumOrder)
			Query = Query & ")"
			
			Result = MDB.ExecuteQuery(Query)
			
		End If
		
		If GCommit Then
			MDB.EndTransaction(Result)
		End If
		
		AddNew = Result
		
	End Function
	
	''' <summary>
	''' Removes every task of the import, following the same GCommit rule as AddNew.
	''' </summary>
	Public Function DeleteAllTaskImpFromImport(ByVal Import As GImport, ByVal GCommit As Boolean) As Boolean
		
		Dim Query As String
		Dim Result As Boolean
		
		Result = True
		
		If GCommit Then
			Result = MDB.BeginTransaction
		End If
		
		If Result Then
			Query = "DELETE FROM TaskImp WHERE CompanyCode" & Import.CompanyCode.VBtoSQLEgal
			Query = Query & " AND Import_Code" & Import.Code.VBtoSQLEgal
			Result = MDB.ExecuteQuery(Query)
		End If
		
		If GCommit Then
			MDB.EndTransaction(Result)
		End If
		
		DeleteAllTaskImpFromImport = Result
		
	End Function
	
	Private Function GetFieldList() As String
		
		GetFieldList = "CompanyCode,Import_Code,TaskType,StartType,TaskValue,NumOrder"
		
	End Function
	
	''' <summary>
	''' Text columns go through SQLToVB on the string fields; numeric columns are assigned directly,
	''' relying on Option Strict Off for the conversion.
	''' </summary>
	Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef TaskImp As GTaskImp)

        With TaskImp
            .CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
            .Import_Code.SQLToVB(result.rdoColumns("Import_Code").Value)
            .TaskType = result.rdoColumns("TaskType").Value
            .StartType = result.rdoColumns("StartType").Value
            .TaskValue.SQLToVB(result.rdoColumns("TaskValue").Value)
            .NumOrder = result.rdoColumns("NumOrder").Value
        End With

	End Sub
	
	''' <summary>
	''' On success, the import's TaskImpList is replaced with a new collection in NumOrder order. On
	''' failure, the existing list is left as it was.
	''' </summary>
	Public Function GetAllTaskImpFromImport(ByRef Import As GImport) As Boolean
		
		Dim Query As String
		
		Dim result As GBasic.GMDBResultSet
		Dim Ok As Boolean
		
		result = Nothing
		Ok = True
		
		Query = "SELECT " & GetFieldList
		Query = Query & " FROM TaskImp"
		Query = Query & " WHERE CompanyCode" & Import.CompanyCode.VBtoSQLEgal
		Query = Query & " AND Import_Code" & Import.Code.VBtoSQLEgal
		Query = Query & " ORDER BY NumOrder"
		
		Ok = MDB.ExecuteQueryWithResultNoNbr(Query, result)
		
		If Ok Then
			Import.TaskImpList = New GCollectionGTaskImp
			Do While Not result.EOF
				' Dim with As New inside the loop creates a new object on each pass, so each list
				' entry is a separate task.
				Dim TaskImp As New GTaskImp
				InitWithResult(result, TaskImp)
				Import.TaskImpList.Add(TaskImp)
				result.MoveNext()
			Loop
			result.Close()
		End If
		
		GetAllTaskImpFromImport = Ok
		
	End Function

    ''' <summary>
    ''' Sauvegardes des tâches
    ''' </summary>
    Public Function SaveAllTaskFromImport(ByVal Import As GImport, ByVal GCommit As Boolean) As Boolean
        ' Delete-then-insert replaces the stored tasks with exactly the list held in memory. When
        ' GCommit is True, both steps share one transaction.
        Dim Result As Boolean

        Result = True

        If GCommit Then
            Result = MDB.BeginTransaction
        End If

        If Result Then
            Result = DeleteAllTaskImpFromImport(Import, False)
        End If

        ' Each task is stamped with the import's company and code before it is inserted. The loop
        ' stops at the first failed insert, so the transaction ends with False.
        If Result Then
            Dim pTask As GTaskImp
            For Each pTask In Import.TaskImpList
                pTask.CompanyCode.Value = Import.CompanyCode.Value
                pTask.Import_Code.Value = Import.Code.Value
                Result = AddNew(pTask, False)
                If Not Result Then Exit For
            Next pTask
        End If

        If GCommit Then
            MDB.EndTransaction(Result)
        End If

        SaveAllTaskFromImport = Result

    End Function
End Class
