''' <summary>
''' Pairs a display text with a file-type key; ToString returns the text so list controls show it.
''' </summary>
Friend Class GHistoContent
   Friend Text As String
   Friend Key As GDeclaration.EFileType

   Public Overrides Function ToString() As String
      Return Text
   End Function
End Class
