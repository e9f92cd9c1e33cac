Imports GBasic

''' <summary>The GBasic rules that GTSKPhoto's jobs rest on.</summary>
Public Class GBasicTests
   <Fact>
   Public Sub SQL_literals_quote_strings_and_write_empty_values_as_NULL()
      ' The apostrophe in O'Neil is doubled, so the value stays inside one SQL string literal;
      ' this is the shared form, and the next lines use the instance form.
      Assert.Equal("'O''Neil'", GBString.VBtoSQL("O'Neil"))
      ' An empty string becomes the bare keyword NULL, not an empty literal.
      Assert.Equal("NULL", New GBString("").VBtoSQL())
      ' VBtoSQLEgal puts the comparison operator in front of the literal, so a WHERE clause is
      ' built by appending its result to a column name.
      Assert.Equal("='AB7'", New GBString("AB7").VBtoSQLEgal())
      ' A GBString built with no value gives " IS NULL", because "= NULL" never matches a row in
      ' SQL.
      Assert.Equal(" IS NULL", New GBString().VBtoSQLEgal())
      ' VB date literals are month/day/year, so this is 31 December 2026 at 13:05:09.
      Dim d As New GBDate(#12/31/2026 13:05:09#)
      ' For SQL Server only the date is written, as yyyymmdd with no separators, and the time is
      ' dropped.
      Assert.Equal("'20261231'", d.DateVBtoSQL(GBasic.GDeclaration.EBaseType.SQLServer))
      ' For PostgreSQL the date and time are written as yyyy-MM-dd HH:mm:ss on a 24-hour clock, so
      ' 13 stays 13.
      Assert.Equal("'2026-12-31 13:05:09'", d.DateTimeVBtoSQL(GBasic.GDeclaration.EBaseType.PostgreSQL))
      Assert.Equal("NULL", New GBDate().DateVBtoSQL(GBasic.GDeclaration.EBaseType.PostgreSQL))
   End Sub

   <Fact>
   Public Sub Ini_reads_return_False_and_the_default_for_a_missing_key()
      Dim f As String = Path.GetTempFileName()
      ' The file holds a comment line, spaces around one "=", a "no" flag, a non-numeric value and
      ' a second section whose keys are numbers.
      File.WriteAllLines(f, {"[Config]", "; comment", "Timer = 500", "batch=no", "bad=x", "[Export]", "1=/a", "2=/b"})
      Dim c As New GConfig
      Assert.True(c.Init(f))
      Dim n As Integer, s As String = Nothing, b As Boolean = True, sh As Short
      ' "config" and "TIMER" still find [Config] and Timer, so lookups ignore case, and the spaces
      ' around "=" are trimmed to give 500.
      Assert.True(c.ReadLong("config", "TIMER", 2000, n))
      Assert.Equal(500, n)
      ' A missing key returns False but still fills the out argument with the default.
      Assert.False(c.ReadString("Config", "DSN", "SD370", s))
      Assert.Equal("SD370", s)
      Assert.True(c.ReadBoolean("Config", "batch", True, b))
      Assert.False(b)
      ' A value that does not parse ("x") also returns False and yields the default 10.
      Assert.False(c.ReadInteger("Config", "bad", 10, sh))
      Assert.Equal(10S, sh)
      Dim count As Short, keys() As String = Nothing, values() As String = Nothing
      ' ReadSection returns the values in file order; the same call also fills count and keys.
      Assert.True(c.ReadSection("Export", count, keys, values))
      Assert.Equal({"/a", "/b"}, values)
      Assert.False(c.ReadSection("Missing", count, keys, values))
      File.Delete(f)
   End Sub

   <Fact>
   Public Sub A_blob_round_trips_and_a_rolled_back_transaction_leaves_nothing()
      Dim db As New GMDB, rs As GMDBResultSet = Nothing, n As Integer
      ' Needs the SD370 ODBC source with a UAF table that has chid, rsnr and bmps columns.
      Assert.True(db.Init("SD370", GBasic.GDeclaration.EDBJob.MANUAL, "", "", False))
      ' All 256 byte values, so any byte changed or cut off on the way through makes the
      ' comparison fail.
      Dim data As Byte() = Enumerable.Range(0, 256).Select(Function(i) CByte(i)).ToArray()
      ' The ? placeholder is bound to 99 and clears rows left behind by an earlier run.
      Assert.True(db.ExecuteQuery("DELETE FROM UAF WHERE chid=?", 99))
      db.BeginTransaction()
      Assert.True(db.ExecuteQuery("INSERT INTO UAF(chid, rsnr) VALUES (99, 'T')"))
      ' The blob is written into bmps of the rows that the WHERE text selects, inside the same
      ' open transaction as the insert.
      Assert.True(db.UpdateBlob("UAF", "bmps", "WHERE chid=99", data))
      db.EndTransaction(True)
      Assert.True(db.ExecuteQueryWithResult("SELECT bmps FROM UAF WHERE chid=99", rs, n))
      Assert.Equal(1, n)
      ' The column is looked up as BMPS although it was selected as bmps.
      Assert.Equal(data, CType(rs.rdoColumns("BMPS").Value, Byte()))
      db.BeginTransaction()
      Assert.True(db.ExecuteQuery("DELETE FROM UAF WHERE chid=99"))
      ' False rolls back, so the delete is undone and the count below stays 1.
      db.EndTransaction(False)
      Assert.True(db.ExecuteQueryWithResult("SELECT * FROM UAF WHERE chid=99", rs, n))
      Assert.Equal(1, n)
      ' A failing statement returns False instead of throwing, and the driver's message is kept in
      ' GB.Error.System.
      Assert.False(db.ExecuteQuery("SELECT nosuchcolumn FROM UAF"))
      Assert.Contains("nosuchcolumn", GBGlobal.GB.Error.System)
      db.Dispose()
   End Sub
End Class
