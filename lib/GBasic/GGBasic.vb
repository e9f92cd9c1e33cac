''' <summary>
''' Paths and the last error shared by the GBasic objects. The paths come from the environment variable
''' SUITE_RUNTIME, the folder holding ini\ and the message files.
''' </summary>
Public Class GGBasic
   Public GPath As String = ""
   Public G7Path As String = ""
   Public GLocalPath As String = ""
   Public [Error] As New GError

   Public Function Init(ByVal bWithPath As Boolean) As Boolean
      Dim root As String = Environment.GetEnvironmentVariable("SUITE_RUNTIME")
      If String.IsNullOrEmpty(root) OrElse Not Directory.Exists(root) Then
         [Error].SetError(ErrEnumeration.gDEFile, "SUITE_RUNTIME does not name the runtime folder")
         Return False
      End If
      root = root.TrimEnd("/"c, "\"c)
      GPath = root
      G7Path = root
      GLocalPath = root
      Return True
   End Function

   ''' <summary>Splits a full path into its folder (without the last separator) and its file name.</summary>
   Public Sub AnalyzePath(ByVal Path As String, ByRef FilePath As String, ByRef FileName As String)
      Dim i As Integer = Math.Max(Path.LastIndexOf("\"c), Path.LastIndexOf("/"c))
      FilePath = If(i >= 0, Path.Substring(0, i), "")
      FileName = Path.Substring(i + 1)
   End Sub

   Public Enum EInitMessages
      ERIMessage
      ERIDataBase
   End Enum

   Public FSystem As New GFSystem
   Public SQLConverter As New GSQLConverter
   ''' <summary>The user's language (1 is the message files' own); the login of the database, if any.</summary>
   Public Language As Integer = 1
   Public UserName As String = ""
   Public Password As String = ""
   ''' <summary>The label of the season being worked on; the suite works on the current one.</summary>
   Public ActiveSeasonLabel As String = CStr(Year(Now))
   Public IsSeasonCurrent As Boolean = True

   ''' <summary>The text of an init failure, completed by the name of what failed.</summary>
   Public Shared Function MessageForInit(ByVal Which As EInitMessages) As String
      Return If(Which = EInitMessages.ERIMessage, "Cannot read the message file of", "Cannot open the database")
   End Function

   ''' <summary>Records an init failure in Error and on the error output.</summary>
   Public Sub ErrorInitMessage(ByVal Text As String, ByVal ClassName As String, ByVal Method As String, ByVal Info As String)
      [Error].InitWithString(Text, GDeclaration.EErrorLevel.ERLFatal, ClassName, Method, Info, [Error].System)
      Console.Error.WriteLine(Text & " (" & ClassName & "." & Method & ") " & [Error].System)
   End Sub

   Public Function ReplaceAllSubString(ByVal Text As String, ByVal Find As String, ByVal ReplaceWith As String) As String
      If String.IsNullOrEmpty(Text) OrElse String.IsNullOrEmpty(Find) Then Return Text
      Return Text.Replace(Find, ReplaceWith)
   End Function

   ''' <summary>A text written into a report formula between single quotes.</summary>
   Public Function VBtoCR(ByVal Text As String) As String
      Return If(Text, "").Replace("'", "''")
   End Function

   ''' <summary>A path written with '\' separators, as this system writes it.</summary>
   Public Shared Function LocalPath(ByVal Path As String) As String
      Return Path.Replace("\"c, IO.Path.DirectorySeparatorChar)
   End Function

   Public Function FileIsAccessible(ByVal Path As String, Optional ByVal bWrite As Boolean = False) As Boolean
      Return File.Exists(LocalPath(Path))
   End Function

   Public Function DirIsAccessible(ByVal Path As String, Optional ByVal bWrite As Boolean = False) As Boolean
      Return Directory.Exists(LocalPath(Path))
   End Function

   Public Function MakeDirectory(ByVal Path As String) As Boolean
      Try
         Directory.CreateDirectory(LocalPath(Path))
      Catch ex As Exception
         [Error].SetError(ErrEnumeration.gDEFile, ex.Message)
         Return False
      End Try
      Return True
   End Function

   Public Function DeleteAllDirectory(ByVal Path As String) As Boolean
      Try
         If Directory.Exists(LocalPath(Path)) Then Directory.Delete(LocalPath(Path), True)
      Catch ex As Exception
         [Error].SetError(ErrEnumeration.gDEFile, ex.Message)
         Return False
      End Try
      Return True
   End Function
   ''' <summary>Init of a web service: the same paths.</summary>
   Public Function InitFromWebService() As Boolean
      Return Init(True)
   End Function

   Private InternalRefCount As Integer

   ''' <summary>A new reference unique in this process: the time to the second and a three-digit counter; its 15 digits
   ''' stay exact in a Double (GBDouble), where callers keep it.</summary>
   Public Function InternalRef() As String
      SyncLock Me
         InternalRefCount = (InternalRefCount + 1) Mod 1000
         Return Now.ToString("yyMMddHHmmss", Globalization.CultureInfo.InvariantCulture) & InternalRefCount.ToString("000")
      End SyncLock
   End Function

   ''' <summary>The season the cash desk sells in, set at login.</summary>
   Public ActiveSeasonCode As String = ""

   ''' <summary>The program's current folder.</summary>
   Public ReadOnly Property GCurrentPath() As String
      Get
         Return Directory.GetCurrentDirectory()
      End Get
   End Property
End Class
