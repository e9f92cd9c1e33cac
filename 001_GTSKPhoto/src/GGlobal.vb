Imports GBasic
Imports GBasicCS

''' <summary>
''' The program's start and the state and helpers that GGTSKPhoto, SD350 and the form share.
''' </summary>
Module GGlobal
   Public TSK As GGTSKPhoto
   Public MIZ As SD350
   Public MMessage As New GMMessage
   Public Config As New GConfig
   Public AppState As GDeclaration.eState = GDeclaration.eState.EStateInit
   Public bBatchMode As Boolean
   Public GSharedPath As String
   Public UseOcc As Boolean
   Public OccRegionId As Integer
   Public _Trace As New GTrace(TraceSourceEnum.GTSKPhoto)

   Private Enum ELabel
      EErrCopyFile
      EErrKillFile
      EErrMoveFile
   End Enum

   Public Sub Main()
      TSK = New GGTSKPhoto
      MIZ = New SD350
      If TSK.Init() Then TSK.Run()
   End Sub

   ''' <summary>Sets the state and shows it in the tray icon and tooltip.</summary>
   Public Sub SetAppState(ByVal State As GDeclaration.eState)
      AppState = State
      TSK.DisplayAppState()
   End Sub

   ''' <summary>Shows the last GBasic error and writes it to the trace.</summary>
   Public Sub DisplayErrorAndLog()
      DisplayMsgBoxAndLog(GBasicGBGlobal_definst.GB.Error.System, MsgBoxStyle.OkOnly, "")
   End Sub

   ''' <summary>Writes the message to the trace and, when not in batch mode, shows it in a message box.</summary>
   Public Function DisplayMsgBoxAndLog(ByVal Message As String, ByVal Style As MsgBoxStyle, ByVal Title As String) As MsgBoxResult
      _Trace.Print(TraceLevel.Error, Message)
      If bBatchMode Then Return MsgBoxResult.Ok
      Return MsgBox(Message, Style, If(Title = "", GGPLApplication_definst.GetApplicationName(GPLApplication.ApplicationEnum.GTSKPhoto), Title))
   End Function

   ''' <summary>Writes the message and the last GBasic error to the trace.</summary>
   Public Sub LogGError(ByVal Message As String)
      _Trace.Print(TraceLevel.Error, "{0} : {1}", Message, GBasicGBGlobal_definst.GB.Error.System)
   End Sub

   ''' <summary>Copies the photo into each folder of the [Export] section, then removes it.</summary>
   Public Function ExportPhoto(ByVal FileName As String) As Boolean
      Dim FilePath As String = Nothing, Name As String = Nothing
      GBasicGBGlobal_definst.GB.AnalyzePath(FileName, FilePath, Name)
      For Each Folder As String In TSK.collExportFiles
         Try
            IO.File.Copy(FileName, Folder & "\" & Name, True)
         Catch ex As Exception
            DisplayMsgBoxAndLog(MMessage.FindMessage(EUITSKPHDomain.EUIGGlobal, ELabel.EErrCopyFile) & " <" & FileName & "> : " & ex.Message, MsgBoxStyle.OkOnly, "")
            Return False
         End Try
      Next
      Return KillFile(FileName)
   End Function

   Public Function KillFile(ByVal FileName As String) As Boolean
      Try
         IO.File.Delete(FileName)
      Catch ex As Exception
         DisplayMsgBoxAndLog(MMessage.FindMessage(EUITSKPHDomain.EUIGGlobal, ELabel.EErrKillFile) & " <" & FileName & "> : " & ex.Message, MsgBoxStyle.OkOnly, "")
         Return False
      End Try
      Return True
   End Function

   ''' <summary>Moves the file, replacing a file of the same name and making the target folder if needed.</summary>
   Public Function MoveFile(ByVal Source As String, ByVal Target As String) As Boolean
      Try
         IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Target))
         If IO.File.Exists(Target) Then IO.File.Delete(Target)
         IO.File.Move(Source, Target)
      Catch ex As Exception
         DisplayMsgBoxAndLog(MMessage.FindMessage(EUITSKPHDomain.EUIGGlobal, ELabel.EErrMoveFile) & " <" & Source & "> : " & ex.Message, MsgBoxStyle.OkOnly, "")
         Return False
      End Try
      Return True
   End Function
End Module
