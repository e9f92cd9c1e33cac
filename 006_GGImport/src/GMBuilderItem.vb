' Reads and writes the items of a builder in the BuilderItem table, where each row is keyed by
' company, builder code and NumOrder. GetAllItemFromBuilder loads the rows into a new
' Builder.ItemList in NumOrder order, and SaveAllItemFromBuilder replaces them by deleting every
' row of the builder and inserting each item of the list again through AddNew. Every write takes
' GCommit, opening and ending its own transaction when True and running in the caller's when
' False.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class GMBuilderItem
	
    Public Function Update(ByVal builderItem As GBuilderItem, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim UpdateQuery As String

        b = True

        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' The row is found by company, builder code and NumOrder, so none of these can be
            ' changed here; the numeric settings are written as bare numbers.
            UpdateQuery = "UPDATE BuilderItem SET ItemType=" & CStr(builderItem.ItemType)
            UpdateQuery = UpdateQuery & ",ConstValue=" & builderItem.ConstValue.VBtoSQL
            UpdateQuery = UpdateQuery & ",CounterValue=" & CStr(builderItem.CounterValue)
            UpdateQuery = UpdateQuery & ",CounterStep=" & CStr(builderItem.CounterStep)
            UpdateQuery = UpdateQuery & ",CounterFormat=" & builderItem.CounterFormat.VBtoSQL
            UpdateQuery = UpdateQuery & ",FirstPartial=" & CStr(builderItem.FirstPartial)
            UpdateQuery = UpdateQuery & ",LastPartial=" & CStr(builderItem.LastPartial)
            UpdateQuery = UpdateQuery & ",NbPartial=" & CStr(builderItem.NbPartial)
            UpdateQuery = UpdateQuery & " WHERE CompanyCode" & builderItem.CompanyCode.VBtoSQLEgal
            UpdateQuery = UpdateQuery & " AND Builder_Code" & builderItem.Builder_Code.VBtoSQLEgal
            UpdateQuery = UpdateQuery & " AND NumOrder=" & CStr(builderItem.NumOrder)
            b = GGlobal.MDB.ExecuteQuery(UpdateQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        Update = b

    End Function

    Public Function DeleteAllItemFromBuilder(ByVal builder As GBuilder, ByVal GCommit As Boolean) As Boolean
        Dim b As Boolean
        Dim Query As String
        b = True
        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' Removes every item of the builder in one statement; GMBuilder.Delete uses it, and
            ' SaveAllItemFromBuilder calls it before reinserting the list.
            Query = "DELETE FROM BuilderItem WHERE CompanyCode" & builder.CompanyCode.VBtoSQLEgal
            Query = Query & " AND Builder_Code" & builder.Code.VBtoSQLEgal
            b = GGlobal.MDB.ExecuteQuery(Query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        DeleteAllItemFromBuilder = b

    End Function

    ''' <summary>
    ''' Private, so inside this class only SaveAllItemFromBuilder inserts items, after it has set
    ''' their keys.
    ''' </summary>
    Private Function AddNew(ByVal builderItem As GBuilderItem, ByVal GCommit As Boolean) As Boolean
        Dim b As Boolean
        Dim Query As String
        b = True
        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' The column order here must match the order of the values appended below, with
            ' NumOrder last.
            Query = "INSERT INTO BuilderItem(CompanyCode,Builder_Code,ItemType,ConstValue,CounterValue,CounterStep,CounterFormat,FirstPartial,LastPartial,NbPartial,NumOrder)"
            Query = Query & "VALUES (" & builderItem.CompanyCode.VBtoSQL
            Query = Query & "," & builderItem.Builder_Code.VBtoSQL
            Query = Query & "," & CStr(builderItem.ItemType)
            Query = Query & "," & builderItem.ConstValue.VBtoSQL
            Query = Query & "," & CStr(builderItem.CounterValue)
            Query = Query & "," & CStr(builderItem.CounterStep)
            Query = Query & "," & builderItem.CounterFormat.VBtoSQL
            Query = Query & "," & CStr(builderItem.FirstPartial)
            Query = Query & "," & CStr(builderItem.LastPartial)
            Query = Query & "," & CStr(builderItem.NbPartial)
            Query = Query & "," & CStr(builderItem.NumOrder)
            Query = Query & ")"
            b = GGlobal.MDB.ExecuteQuery(Query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        AddNew = b

    End Function

    Private Function GetFieldList() As String

        GetFieldList = "CompanyCode,Builder_Code,ItemType,ConstValue,CounterValue,CounterStep,CounterFormat,FirstPartial,LastPartial,NbPartial,NumOrder"

    End Function

    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef builderItem As GBuilderItem)

        builderItem.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        builderItem.Builder_Code.SQLToVB(result.rdoColumns("Builder_Code").Value)
        builderItem.ItemType = result.rdoColumns("ItemType").Value
        ' ConstValue goes through GGlobal.SQLToVBWithoutTrim straight into Value, unlike the other
        ' text columns that use their own SQLToVB; BuildValue appends this text unchanged.
        builderItem.ConstValue.Value = GGlobal.SQLToVBWithoutTrim(result.rdoColumns("ConstValue").Value)
        builderItem.CounterValue = result.rdoColumns("CounterValue").Value
        builderItem.CounterStep = result.rdoColumns("CounterStep").Value
        builderItem.CounterFormat.SQLToVB(result.rdoColumns("CounterFormat").Value)
        builderItem.NumOrder = result.rdoColumns("NumOrder").Value
        builderItem.FirstPartial = result.rdoColumns("FirstPartial").Value
        builderItem.LastPartial = result.rdoColumns("LastPartial").Value
        builderItem.NbPartial = result.rdoColumns("NbPartial").Value

    End Sub

    Public Function GetAllItemFromBuilder(ByRef builder As GBuilder) As Boolean

        Dim Query As String
        Dim result As GBasic.GMDBResultSet
        Dim builderItem As GBuilderItem
        Dim b As Boolean

        result = Nothing

        b = True

        Query = "SELECT " & GetFieldList()
        Query = Query & " FROM BuilderItem"
        Query = Query & " WHERE CompanyCode" & builder.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Builder_Code" & builder.Code.VBtoSQLEgal
        Query = Query & " ORDER BY NumOrder"

        ' This call returns no row count, so the loop below relies on EOF, and zero rows leave an
        ' empty list.
        b = GGlobal.MDB.ExecuteQueryWithResultNoNbr(Query, result)

        If b Then
            ' A new list replaces the old one only when the query ran; on failure the builder
            ' keeps its previous ItemList.
            builder.ItemList = New GCollectionGBuilderItem

            Do Until result.EOF
                builderItem = New GBuilderItem
                InitWithResult(result, builderItem)
                builder.ItemList.Add(builderItem)
                result.MoveNext()
            Loop
            ' The set is closed here, so callers have nothing to release.
            result.Close()
        End If

        GetAllItemFromBuilder = b

    End Function

    Public Function SaveAllItemFromBuilder(ByVal builder As GBuilder, ByVal GCommit As Boolean) As Boolean

        Dim builderItem As GBuilderItem
        Dim b As Boolean

        b = True
        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        ' Delete then insert: all existing rows of the builder go first, so items dropped from the
        ' list disappear from the table.
        If b Then b = DeleteAllItemFromBuilder(builder, False)

        If b Then
            For Each builderItem In builder.ItemList
                ' Each item takes the builder's company and code before insertion, so the rows
                ' follow the builder even if the items carried other keys; NumOrder is kept as it
                ' is.
                builderItem.CompanyCode.Value = builder.CompanyCode.Value
                builderItem.Builder_Code.Value = builder.Code.Value
                b = AddNew(builderItem, False)
                ' The first failed insert stops the loop, and its False is what EndTransaction
                ' receives when GCommit is True.
                If Not b Then Exit For
            Next builderItem
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        SaveAllItemFromBuilder = b

    End Function

End Class
