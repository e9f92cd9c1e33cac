''' <summary>The GBString rules the definitions' SQL and the line reading rest on.</summary>
Public Class GBStringTests
   <Fact>
   Public Sub SqlLiteralsQuoteAndTurnEmptyIntoNull()
      ' The single quote is doubled inside the literal, and an empty string becomes NULL. The
      ' equality and difference forms turn empty into IS NULL and IS NOT NULL.
      Assert.Equal("'O''Neil'", New GBString("O'Neil").VBtoSQL())
      Assert.Equal("NULL", New GBString("").VBtoSQL())
      Assert.Equal("='A'", New GBString("A").VBtoSQLEgal())
      Assert.Equal(" IS NULL", New GBString("").VBtoSQLEgal())
      Assert.Equal("<>'A'", New GBString("A").VBtoSQLDiff())
      Assert.Equal(" IS NOT NULL", New GBString("").VBtoSQLDiff())
   End Sub

   <Fact>
   Public Sub SeparateSplitsAtTheFirstSeparatorOrKeepsTheWholeText()
      Dim Before As String = "", After As String = ""
      ' Only the first ';' splits, so After keeps the later separators. Without a separator, After
      ' is empty.
      Call New GBString("12;Smith;Paris").Separate(";", Before, After)
      Assert.Equal("12", Before)
      Assert.Equal("Smith;Paris", After)
      Call New GBString("Paris").Separate(";", Before, After)
      Assert.Equal("Paris", Before)
      Assert.Equal("", After)
   End Sub

   <Fact>
   Public Sub CutSplitsAfterTheLength()
      Dim Before As String = "", After As String = ""
      ' Before takes the first 9 characters; a shorter text goes whole into Before.
      Call New GBString("123456789Smith").Cut(9, Before, After)
      Assert.Equal("123456789", Before)
      Assert.Equal("Smith", After)
      Call New GBString("123").Cut(9, Before, After)
      Assert.Equal("123", Before)
      Assert.Equal("", After)
   End Sub
End Class
