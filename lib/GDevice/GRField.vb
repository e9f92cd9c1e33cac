''' <summary>A field printed on a paper ticket: its type, style, barcode format and content.</summary>
Public Class GRField
  Public FieldType As GDeclaration.EFieldType
  Public Style As GDeclaration.EStyle
  Public Format As GDeclaration.EBarCodeFormat
  Public AutoIncr As Integer
  Public Info As String = ""
  Public Row As Integer
  Public Column As Integer
End Class
