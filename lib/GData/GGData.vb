''' <summary>
''' The business database and the settings of this installation, read from GB.GPath\ini\GData.ini:
''' [Database] DSN, [Config] CompanyCode and SharedPath (a relative path is taken under GB.GPath).
''' </summary>
Public Class GGData
   Public DSN As String = ""
   Public CompanyCode As String = ""
   Public GSharedPath As String = ""
   Public MDB As GMDB

   Public Function Init() As Boolean
      Dim Config As New GConfig
      If Config.Init(GBGlobal.GB.GPath & "\ini\GData.ini") = False Then Return False
      Config.ReadString("Database", "DSN", "G7", DSN)
      Config.ReadString("Config", "CompanyCode", "", CompanyCode)
      Config.ReadString("Config", "SharedPath", "", GSharedPath)
      If Not IO.Path.IsPathRooted(GSharedPath) Then GSharedPath = GBGlobal.GB.GPath & "\" & GSharedPath
      Return ConnectDB()
   End Function

   Public Function ConnectDB() As Boolean
      If MDB IsNot Nothing Then Return True
      MDB = New GMDB
      If MDB.Init(DSN, GDeclaration.EDBJob.MANUAL, "", "", False) = False Then
         MDB = Nothing
         Return False
      End If
      Return True
   End Function

   Public Sub DisconnectDB()
      If MDB IsNot Nothing Then
         MDB.Dispose()
         MDB = Nothing
      End If
   End Sub
End Class
