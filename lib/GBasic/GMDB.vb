Imports System.Data.Odbc

''' <summary>
''' A connection to the database behind an ODBC DSN. Each call returns False on failure and leaves the
''' reason in GBGlobal.GB.Error.
''' </summary>
Public Class GMDB
   Implements IDisposable

   Private Connection As OdbcConnection
   Private Transaction As OdbcTransaction
   ''' <summary>How many users of the connection (the libraries that share it) have begun the open transaction and not ended it.</summary>
   Private TransactionUsers As Integer
   Private _BaseType As EBaseType = EBaseType.SQLServer

   Public ReadOnly Property BaseType As EBaseType
      Get
         Return _BaseType
      End Get
   End Property

   Public Function Init(ByVal DSN As String, ByVal Job As EDBJob, ByVal Login As String, ByVal Password As String, ByRef bReadOnly As Boolean) As Boolean
      Dim cs As String = "DSN=" & DSN
      If Not String.IsNullOrEmpty(Login) Then cs &= ";UID=" & Login & ";PWD=" & Password
      Try
         Connection = New OdbcConnection(cs)
         Connection.Open()
         If Connection.Driver.ToLowerInvariant().Contains("psql") Then _BaseType = EBaseType.PostgreSQL
      Catch ex As Exception
         Connection = Nothing
         Return Fail(ex)
      End Try
      Return True
   End Function

   Private Function Fail(ByVal ex As Exception) As Boolean
      GBGlobal.GB.Error.SetError(ErrEnumeration.gDEDatabase, ex.Message)
      Return False
   End Function

   ''' <summary>A command of the connection; each ? in the query takes the next of Params.</summary>
   Private Function NewCommand(ByVal strQuery As String, ByVal ParamArray Params() As Object) As OdbcCommand
      Dim cmd As New OdbcCommand(strQuery, Connection, Transaction)
      For Each p As Object In Params
         cmd.Parameters.AddWithValue("p" & cmd.Parameters.Count, If(p, DBNull.Value))
      Next
      Return cmd
   End Function

   Public Function ExecuteQuery(ByVal strQuery As String, ByVal ParamArray Params() As Object) As Boolean
      Try
         NewCommand(strQuery, Params).ExecuteNonQuery()
      Catch ex As Exception
         Return Fail(ex)
      End Try
      Return True
   End Function

   Public Function ExecuteQueryWithResultNoNbr(ByVal strQuery As String, ByRef rs As GMDBResultSet, ByVal ParamArray Params() As Object) As Boolean
      Dim table As New DataTable
      Try
         Using adapter As New OdbcDataAdapter(NewCommand(strQuery, Params))
            adapter.Fill(table)
         End Using
      Catch ex As Exception
         rs = Nothing
         Return Fail(ex)
      End Try
      rs = New GMDBResultSet(table)
      Return True
   End Function

   Public Function ExecuteQueryWithResult(ByVal strQuery As String, ByRef rs As GMDBResultSet, ByRef lCount As Integer, ByVal ParamArray Params() As Object) As Boolean
      If ExecuteQueryWithResultNoNbr(strQuery, rs, Params) = False Then
         lCount = 0
         Return False
      End If
      lCount = rs.RowCount
      Return True
   End Function

   ''' <summary>Begins the connection's transaction, or joins the one that another user of the connection has begun.</summary>
   Public Function BeginTransaction() As Boolean
      Try
         If Transaction Is Nothing Then Transaction = Connection.BeginTransaction()
      Catch ex As Exception
         Return Fail(ex)
      End Try
      TransactionUsers += 1
      Return True
   End Function

   ''' <summary>Rolls the transaction back at once; commits it when the last of its users ends it.</summary>
   Public Function EndTransaction(ByVal bCommit As Boolean) As Boolean
      If Transaction Is Nothing Then Return True
      TransactionUsers -= 1
      If bCommit AndAlso TransactionUsers > 0 Then Return True
      Try
         If bCommit Then Transaction.Commit() Else Transaction.Rollback()
      Catch ex As Exception
         Return Fail(ex)
      Finally
         Transaction = Nothing
         TransactionUsers = 0
      End Try
      Return True
   End Function

   ''' <summary>Writes the bytes into the column of the rows that whereClause selects.</summary>
   Public Function UpdateBlob(ByVal Table As String, ByVal Column As String, ByVal whereClause As String, ByVal Data() As Byte) As Boolean
      Try
         Dim cmd As OdbcCommand = NewCommand("UPDATE " & Table & " SET " & Column & "=? " & whereClause)
         cmd.Parameters.Add("data", OdbcType.VarBinary, Data.Length).Value = Data
         cmd.ExecuteNonQuery()
      Catch ex As Exception
         Return Fail(ex)
      End Try
      Return True
   End Function

   Public Sub Dispose() Implements IDisposable.Dispose
      If Connection IsNot Nothing Then
         EndTransaction(False)
         Connection.Dispose()
         Connection = Nothing
      End If
   End Sub

   ''' <summary>Opens the DSN with the login it names.</summary>
   Public Function Init(ByVal DSN As String) As Boolean
      Return Init(DSN, EDBJob.MANUAL, "", "", False)
   End Function

   ''' <summary>Runs a query whose ? markers take the values given, in order.</summary>
   Public Function ExecuteQueryWithParameters(ByVal strQuery As String, ByRef rs As GMDBResultSet, ByVal ParamArray Values() As Object) As Boolean
      Return ExecuteQueryWithResultNoNbr(strQuery, rs, Values)
   End Function
End Class
