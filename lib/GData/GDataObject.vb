Imports System.Reflection

''' <summary>
''' The base of the business objects: each public field (GBString, GBDate, GBBoolean, GBDouble, number or text)
''' is the column of the same name in TableName. AddNew, Update, Delete and FindBy write and read the row whose
''' KeyFields match, with parameters. GCommit False leaves the caller's open transaction to end the work.
''' </summary>
Public MustInherit Class GDataObject
   Protected MustOverride ReadOnly Property TableName() As String

   ''' <summary>The fields of the table's key; most objects are keyed by company and code.</summary>
   Protected Overridable ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"CompanyCode", "Code"}
      End Get
   End Property

   ''' <summary>The connection of the library that owns the object.</summary>
   Protected Overridable ReadOnly Property Database() As GBasic.GMDB
      Get
         Return GDGlobal.GD.MDB
      End Get
   End Property

   Private Function Columns() As FieldInfo()
      Return Array.FindAll(Me.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance), Function(f) f.FieldType.IsPrimitive OrElse f.FieldType Is GetType(String) OrElse f.FieldType.Namespace = "GBasic")
   End Function

   Private Function ValueOf(ByVal f As FieldInfo) As Object
      Dim v As Object = f.GetValue(Me)
      If TypeOf v Is GBasic.GBString Then v = If(CType(v, GBasic.GBString).Value = "", Nothing, CType(v, GBasic.GBString).Value)
      If TypeOf v Is GBasic.GBDate Then v = If(CType(v, GBasic.GBDate).Value = Date.MinValue, Nothing, CObj(CType(v, GBasic.GBDate).Value))
      If TypeOf v Is GBasic.GBBoolean Then v = CShort(If(CType(v, GBasic.GBBoolean).Value, 1, 0))
      If TypeOf v Is GBasic.GBDouble Then v = CType(v, GBasic.GBDouble).Value
      If TypeOf v Is Boolean Then v = CShort(If(v, 1, 0))
      Return If(v, DBNull.Value)
   End Function

   Private Sub SetValue(ByVal f As FieldInfo, ByVal v As Object)
      Dim cur As Object = f.GetValue(Me)
      If TypeOf cur Is GBasic.GBString Then
         CType(cur, GBasic.GBString).SQLToVB(v)
      ElseIf TypeOf cur Is GBasic.GBDate Then
         CType(cur, GBasic.GBDate).Value = If(IsDBNull(v), Date.MinValue, CDate(v))
      ElseIf TypeOf cur Is GBasic.GBBoolean Then
         CType(cur, GBasic.GBBoolean).SQLToVB(v)
      ElseIf TypeOf cur Is GBasic.GBDouble Then
         CType(cur, GBasic.GBDouble).Value = If(IsDBNull(v), 0, CDbl(v))
      ElseIf Not IsDBNull(v) Then
         f.SetValue(Me, CTypeDynamic(v, f.FieldType))
      End If
   End Sub

   Private Function KeyWhere(ByVal Values As List(Of Object)) As String
      Dim s As String = ""
      For Each k As String In KeyFields
         s &= If(s = "", " WHERE ", " AND ") & k & "=?"
         Values.Add(ValueOf(Me.GetType().GetField(k)))
      Next
      Return s
   End Function

   ''' <summary>Adds the row; a row with the same key already there is an error gDEDuplicate.</summary>
   Public Overridable Function AddNew(Optional ByVal GCommit As Boolean = True) As Boolean
      Dim names As New List(Of String), values As New List(Of Object), rs As GBasic.GMDBResultSet = Nothing
      If KeyFields.Length > 0 Then
         Dim where As String = KeyWhere(values)
         If Not Database.ExecuteQueryWithResultNoNbr("SELECT 1 FROM " & TableName & where, rs, values.ToArray()) Then Return False
         If Not rs.EOF Then
            GBasic.GBGlobal.GB.Error.SetError(GBasic.ErrEnumeration.gDEDuplicate, TableName & ": the row" & where & " is already there")
            Return False
         End If
         values.Clear()
      End If
      For Each f As FieldInfo In Columns()
         names.Add(f.Name)
         values.Add(ValueOf(f))
      Next
      Return Database.ExecuteQuery("INSERT INTO " & TableName & " (" & String.Join(",", names) & ") VALUES (" & String.Join(",", names.ConvertAll(Function(n) "?")) & ")", values.ToArray())
   End Function

   Public Overridable Function Update(Optional ByVal GCommit As Boolean = True) As Boolean
      Dim sets As New List(Of String), values As New List(Of Object)
      For Each f As FieldInfo In Columns()
         sets.Add(f.Name & "=?")
         values.Add(ValueOf(f))
      Next
      Return Database.ExecuteQuery("UPDATE " & TableName & " SET " & String.Join(",", sets) & KeyWhere(values), values.ToArray())
   End Function

   Public Overridable Function Delete(Optional ByVal GCommit As Boolean = True) As Boolean
      Dim values As New List(Of Object)
      Return Database.ExecuteQuery("DELETE FROM " & TableName & KeyWhere(values), values.ToArray())
   End Function

   ''' <summary>Loads the first row whose columns equal the values (pairs of column name and value).</summary>
   Public Function FindBy(ByVal ParamArray NamesAndValues() As Object) As Boolean
      Dim where As String = "", values As New List(Of Object), rs As GBasic.GMDBResultSet = Nothing
      For i As Integer = 0 To NamesAndValues.Length - 1 Step 2
         Dim v As Object = NamesAndValues(i + 1)
         If TypeOf v Is GBasic.GBString Then v = CType(v, GBasic.GBString).Value
         where &= If(where = "", " WHERE ", " AND ") & NamesAndValues(i) & "=?"
         values.Add(v)
      Next
      If Not Database.ExecuteQueryWithResultNoNbr("SELECT * FROM " & TableName & where, rs, values.ToArray()) OrElse rs.EOF Then Return False
      For Each f As FieldInfo In Columns()
         If rs.CurrentRow.Table.Columns.Contains(f.Name) Then SetValue(f, rs.CurrentRow(f.Name))
      Next
      Return True
   End Function
End Class
