' Runs a tray application that imports photos into the database on a timer. Init reads the ini
' file, opens the message database and writes the SQL Server DSN. Run then shows a tray icon with
' a Pause/Quit menu and pumps Windows messages until ExitTsk sets the exit flag. Each timer tick
' checks the optional working-hours window and closes the database outside it. Inside the window
' it opens the database through GGlobal.MIZ and imports photos from two shared folders.
' GGlobal.AppState drives the tray tooltip, the icon and whether the Pause item is enabled.
Imports GBasic
Imports GBasicCS
Imports GPLApplication
Imports GSDControl

Friend Class GGTSKPhoto
   ''' <summary>
   ''' Init first reads only the file name from the ini file, then replaces it with the full path
   ''' under G7Path.
   ''' </summary>
   Public MDataBaseName As String

   ''' <summary>
   ''' These four values come from the UAF section and are written into each UAF row that SD350
   ''' inserts; UAFgrnr is used only for photos not remapped through OCC.
   ''' </summary>
   Public UAFbect As Byte
   Public UAFadnr As Integer
   Public UAFgrnr As Integer
   Public UAFbtyp As Short

   ''' <summary>
   ''' The DSN name and SQL credentials are read through GGlobal.TSK when SD350.OpenDB connects.
   ''' </summary>
   Public strDSN As String
   Public SqlLogin As String
   Public SqlPassword As String

   ''' <summary>
   ''' Filled from the Export section, one trimmed entry per key.
   ''' </summary>
   Public collExportFiles As New GCollectionString

   ''' <summary>
   ''' Only the time of day matters, because the tick compares them with TimeOfDay; bUseHour stays
   ''' False unless Init parsed a valid "start-end" pair.
   ''' </summary>
   Public HourStart As Date
   Public HourEnd As Date
   Public bUseHour As Boolean
   Public nRetryMinutes As Short

   ''' <summary>
   ''' Timer period in milliseconds, 2000 unless the ini file sets Config/Timer.
   ''' </summary>
   Private TimerInterval As Integer

   Private WithEvents MyNotifyIcon As New System.Windows.Forms.NotifyIcon
   Private WithEvents MyTimer As New System.Windows.Forms.Timer

   ''' <summary>
   ''' Earliest moment the tick may try to open the database again; its default minimum value lets
   ''' the first tick try at once.
   ''' </summary>
   Private dtRetryOpenDB As Date
   ''' <summary>
   ''' Set only by ExitTsk and polled by the loop in Run.
   ''' </summary>
   Private bExitApp As Boolean

   '----- Declare instance of menus -----
   Dim mnuPause As System.Windows.Forms.MenuItem
   Dim mnuQuit As System.Windows.Forms.MenuItem

   ''' <summary>
   ''' Init must have succeeded first, since the timer interval and the menu labels from the message
   ''' database are set up there.
   ''' </summary>
   Public Sub Run()
      Try
         '----- start the application -----
         GGlobal.AppState = GDeclaration.eState.EStateRun

         '----- Define the behavior of NotifyIcon -----
         MyNotifyIcon.ContextMenu = BuildContextMenu()
         ' Must follow BuildContextMenu, because DisplayAppState sets mnuPause.Enabled.
         DisplayAppState()
         MyNotifyIcon.Visible = True

         '----- init the timer -----
         With MyTimer
            ' Once enabled, ticks are dispatched by the DoEvents calls in the loop below.
            .Interval = TimerInterval
            .Enabled = True
         End With

         '----- Display the form frmGTSKPhoto.frm -----
         Dim frm As New frmGTSKPhoto
         frm.Show()

         '----- main loop -----
         Do While bExitApp = False
            ' Timer ticks and menu clicks run inside DoEvents, and the sleep keeps the loop from
            ' spinning; a shutdown request takes effect within about half a second.
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(500)
         Loop

         ' The database is closed only once, after the loop ends, whatever state the ticks left it
         ' in.
         GGlobal.MIZ.CloseDB()

         _Trace.Print(TraceLevel.Info, "GTSKPhoto closed")
      Finally
         '----- Dispose the NotifyIcon -----
         With MyNotifyIcon
            ' The icon is hidden and its Icon disposed before the NotifyIcon itself, so no stale
            ' icon stays in the tray even if Run threw.
            .Visible = False

            If .Icon IsNot Nothing Then
               .Icon.Dispose()
               .Icon = Nothing
            End If

            .Dispose()
         End With

         '----- Delete variable -----
         MyNotifyIcon = Nothing
      End Try
   End Sub

   '+---------------------------------+
   '| Procedure for Building the Menu |
   '+---------------------------------+
   '
   Private Function BuildContextMenu() As System.Windows.Forms.ContextMenu
      ' The function name serves as the return variable.
      BuildContextMenu = New System.Windows.Forms.ContextMenu

      '----- Create the Pause Menu Item and add it to the Context Menu -----

      mnuPause = New System.Windows.Forms.MenuItem(GGlobal.MMessage.FindMessage(GDeclaration.EUITSKPHDomain.EUITDfrmGTSKPh, GDeclaration.ELabel.EmnuPause), AddressOf mnuPause_Click)
      ' The default item is also what a double-click on the tray icon toggles.
      mnuPause.DefaultItem = True
      BuildContextMenu.MenuItems.Add(mnuPause)

      '----- Add a separator -----
      BuildContextMenu.MenuItems.Add("-")
      '----- Create Exit Menu Item and add it to the Context Menu -----

      mnuQuit = New System.Windows.Forms.MenuItem(GGlobal.MMessage.FindMessage(GDeclaration.EUITSKPHDomain.EUITDfrmGTSKPh, GDeclaration.ELabel.EmnuQuit), AddressOf mnuQuit_Click)
      BuildContextMenu.MenuItems.Add(mnuQuit)
   End Function

   '*********************************************************************

   Public Sub mnuPause_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
      ' Only Run and Pause swap; in any other state the state is left as it is.
      Select Case GGlobal.AppState
         Case GDeclaration.eState.EStateRun
            GGlobal.AppState = GDeclaration.eState.EStatePause

         Case GDeclaration.eState.EStatePause
            GGlobal.AppState = GDeclaration.eState.EStateRun
      End Select

      mnuPause.Checked = (GGlobal.AppState = GDeclaration.eState.EStatePause)

      ' Pausing stops the ticks entirely, so no database opening or photo import happens until
      ' resumed.
      MyTimer.Enabled = Not (GGlobal.AppState = GDeclaration.eState.EStatePause)
      DisplayAppState()
   End Sub

   Public Sub mnuQuit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
      ExitTsk()
   End Sub

   Private Sub MyNotityIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyNotifyIcon.DoubleClick
      ' A double-click goes through the same toggle as the Pause menu item.
      mnuPause_Click(sender, Nothing)
   End Sub

   Private Sub MyTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyTimer.Tick
      ' The static flag persists across ticks and blocks a nested tick while one is still running,
      ' for example while a message box is shown during an import.
      Static bInTimer As Boolean

      If bInTimer Then
         Exit Sub
      End If
      bInTimer = True

      '----- If OffSchedule then exit -----
      Dim bContinue As Boolean
      Dim timeNow As Date = TimeOfDay
      If GGlobal.TSK.bUseHour Then
         If GGlobal.TSK.HourStart <= GGlobal.TSK.HourEnd Then
            ' One minute of grace is added to the end: with 08:00-18:00, 18:00:45 still counts as
            ' inside the window.
            bContinue = (timeNow >= GGlobal.TSK.HourStart) And (timeNow <= DateAdd(DateInterval.Second, 59, GGlobal.TSK.HourEnd))
         Else
            ' Start later than end means the window spans midnight: with 22:00-06:00, 23:30 passes
            ' the first test and 05:00 the second, while 12:00 fails both.
            bContinue = (timeNow >= GGlobal.TSK.HourStart) Or (timeNow <= DateAdd(DateInterval.Second, 59, GGlobal.TSK.HourEnd))
         End If
      Else
         bContinue = True
      End If

      If bContinue = False Then
         ' Outside the window the connection is dropped; the next tick inside the window reopens
         ' it.
         GGlobal.SetAppState(GDeclaration.eState.EStateOffSchedule)

         GGlobal.MIZ.CloseDB()

      ElseIf Now >= Me.dtRetryOpenDB Then

         '----- open Db if it is the right time -----
         If GGlobal.MIZ.OpenDB() = False Then
            ' In batch mode a failed open is retried after nRetryMinutes (10 by default).
            ' Otherwise the application quits, as the existing comment says.
            If GGlobal.bBatchMode Then
               ' Until this time passes, the ElseIf above skips the whole open-and-import branch.
               Me.dtRetryOpenDB = DateAdd(DateInterval.Minute, GGlobal.TSK.nRetryMinutes, Now)
            Else
               '-- no retry on start : exit application
               ExitTsk()
            End If
         Else
            '----- Search for a photo in the app directory -----
            If GGlobal.MIZ.InsertPhotos(GGlobal.GSharedPath & "\Photo\Control", True) = False Then
               ' A False result from the Control folder pass ends the application.
               ExitTsk()
            Else
               '----- Reread the DB because User could have open DB canceled dialog -----
               If GGlobal.MIZ.IsDatabaseOpened Then
                  '----- Search for a photo in the app directory -----
                  If GGlobal.MIZ.InsertPhotos(GGlobal.GSharedPath & "\Photo\ControlImport", False) = False Then
                     ' In the ControlImport folder, imported files are deleted instead of
                     ' exported, because the second argument is False.
                     ExitTsk()
                  End If
               End If
            End If
         End If

      End If

      ' Reset only on a normal return.
      bInTimer = False
   End Sub

   Public Function Init() As Boolean
      Dim nValue As Short
      Dim bMessageOK As Boolean
      Dim strValue As String
      Dim section() As String
      Dim nPos As Integer
      Dim strHourStart As String
      Dim strHourEnd As String
      Dim szStr() As String

      ' The GBasic globals come first because GPath and G7Path, used below for the ini file and
      ' the message database, come from them.
      If GBasicGBGlobal_definst.GB.Init(True) = False Then
         Return False
      End If

      If GGPLApplication_definst.Init = False Then
         Return False
      End If

      '----- initialize the ini file -----
      GGlobal.Config.Init(GBasicGBGlobal_definst.GB.GPath & "\ini\GTSKPhoto.ini")

      '----- set the name of the database of messages -----
      If GGlobal.Config.ReadString("Database", "Message", "", MDataBaseName) = False Then
         Return False
      End If
      ' The configured message database name is relative to G7Path.
      MDataBaseName = GBasicGBGlobal_definst.GB.G7Path & "\" & MDataBaseName

      '----- initialize the database of messages -----
      bMessageOK = GGlobal.MMessage.Init(MDataBaseName)
      ' The message database has to be ready before anything calls FindMessage, including the menu
      ' and tooltip built by Run.
      If bMessageOK = False Then
         Return False
      End If

      '----- read the data -----
      If GGlobal.Config.ReadInteger("UAF", "bect", 0, nValue) = False Then
         Return False
      End If
      ' CByte requires the configured bect to be between 0 and 255.
      UAFbect = CByte(nValue)
      If GGlobal.Config.ReadString("UAF", "adnr", "", strValue) = False Then
         Return False
      End If
      ' adnr and grnr are read as text and converted with CInt.
      UAFadnr = CInt(strValue)
      If GGlobal.Config.ReadString("UAF", "grnr", "", strValue) = False Then
         Return False
      End If
      UAFgrnr = CInt(strValue)

      If GGlobal.Config.ReadInteger("UAF", "btyp", 0, nValue) = False Then
         Return False
      End If
      UAFbtyp = nValue

      '----- read the Export section -----
      If GGlobal.Config.ReadSection("Export", nValue, section, szStr) Then
         ' ReadSection returns the entry count in nValue and the entries in szStr; a missing
         ' section leaves the collection empty.
         For nPos = 0 To nValue - 1
            collExportFiles.Add(Trim(szStr(nPos)))
         Next
      End If

      ' The results of these reads are not checked, so an absent key keeps its default: timer 2000
      ' ms, DSN "SD370", batch mode on, retry every 10 minutes.
      GGlobal.Config.ReadLong("Config", "Timer", 2 * 1000, TimerInterval)
      GGlobal.Config.ReadString("Config", "DSN", "SD370", strDSN)

      GGlobal.Config.ReadBoolean("Config", "batch", True, bBatchMode)

      GGlobal.Config.ReadInteger("Config", "retry", 10, nRetryMinutes)

      '----- build the pair of data bHour and eHour -----
      If GGlobal.Config.ReadString("Config", "time", "", strValue) = True Then
         ' For "06:00-22:00", nPos is 6, giving "06:00" and "22:00".
         nPos = InStr(strValue, "-")
         ' Without a dash, or if either half is not a valid time, bUseHour stays False and the
         ' tick runs at any hour.
         If nPos Then
            strHourStart = Left(strValue, nPos - 1)
            strHourEnd = Mid(strValue, nPos + 1)
            If IsDate(strHourStart) And IsDate(strHourEnd) Then
               HourStart = CDate(strHourStart)
               HourEnd = CDate(strHourEnd)
               bUseHour = True
            End If
         End If
      End If

      '----- initialize the data base SD370 -----
      If InitDsnSD370() = False Then
         ' Runs last because it uses strDSN, read above.
         Return False
      End If

      Return True
   End Function
   Private Function InitDsnSD370() As Boolean

      ' The GData and GSDControl globals are opened here only to read shared settings: the shared
      ' path, the OCC options and the SQL credentials.
      Dim dataGlobal As New GData.GDGlobal
      Dim gd As GData.GGData = dataGlobal.GD
      If gd.Init() = False Then
         Return False
      End If


      Dim gGSDControl As New GSDControl.GSDGlobal
      Dim sdControl As GSDControl.GGSDControl = gGSDControl.GGSDC
      If sdControl.Init() = False Then
         Return False
      End If

      ' GSharedPath is the root of the Photo\Control, Photo\ControlImport and Photo\ControlSkip
      ' folders used by the import.
      GSharedPath = gd.GSharedPath
      UseOcc = sdControl.UseOcc
      OccRegionId = sdControl.CommonConfig.RegionId

      Dim SkCompany As New GSDControl.GACSkiCompany

      ' The company found by gd.CompanyCode must have both a DAZ server and a DAZ database set;
      ' otherwise the DSN cannot be built and Init fails.
      If SkCompany.Find(gd.CompanyCode) = False OrElse String.IsNullOrEmpty(SkCompany.DAZServer.Value) OrElse String.IsNullOrEmpty(SkCompany.DAZDatabase.Value) Then
         MsgBox("DAZ connection is not configured yet : Check configuration in Access Adapter module")
         gd.DisconnectDB()
         sdControl.DisconnectDB()
         Return False

      End If
      ' Stored on this object so SD350.OpenDB can log in with them.
      SqlLogin = sdControl.CommonConfig.SqlLogin
      SqlPassword = sdControl.CommonConfig.SqlPassword

      Dim DSN As New GBasic.GDsn
      ' The DSN named strDSN is pointed at the company's DAZ server and database; SD350.OpenDB
      ' later connects through it.
      DSN.InitSQLServer(strDSN, SkCompany.DAZServer.Value, SkCompany.DAZDatabase.Value)
      If DSN.Save(False) = False Then
         gd.DisconnectDB()
         sdControl.DisconnectDB()
         Return False
      End If

      ' Once the settings are copied out, the two helper connections are no longer needed.
      gd.DisconnectDB()
      sdControl.DisconnectDB()

      Return True
   End Function

   Public Sub DisplayAppState()
      Dim strTip As String
      Dim aIcon As System.Drawing.Icon

      ' Run state uses the plain application name and icon; each other listed state appends a
      ' localized suffix and loads a matching icon embedded in this assembly.
      strTip = GGPLApplication_definst.GetApplicationName(ApplicationEnum.GTSKPhoto)
      aIcon = GGPLApplication_definst.GetApplicationIcon(ApplicationEnum.GTSKPhoto)

      Select Case GGlobal.AppState
         Case GDeclaration.eState.EStatePause
            strTip &= " - " & GGlobal.MMessage.FindMessage(GDeclaration.EUITSKPHDomain.EUITDfrmGTSKPh, GDeclaration.ELabel.EPause)

            aIcon = GUI.GGUI.LoadIconFromAssembly("TskPhotoPause.ico", System.Reflection.Assembly.GetExecutingAssembly())

         Case GDeclaration.eState.EStateOffSchedule
            strTip &= " - " & GGlobal.MMessage.FindMessage(GDeclaration.EUITSKPHDomain.EUITDfrmGTSKPh, GDeclaration.ELabel.EOff)

            aIcon = GUI.GGUI.LoadIconFromAssembly("TskPhotoOff.ico", System.Reflection.Assembly.GetExecutingAssembly())
         Case GDeclaration.eState.EStateErrorDB
            strTip &= " - " & GGlobal.MMessage.FindMessage(GDeclaration.EUITSKPHDomain.EUITDfrmGTSKPh, GDeclaration.ELabel.EError)

            aIcon = GUI.GGUI.LoadIconFromAssembly("TskPhotoError.ico", System.Reflection.Assembly.GetExecutingAssembly())
      End Select

      With MyNotifyIcon
         .Text = strTip
         .Icon = aIcon
      End With

      ' Pause can be toggled only in Run or Pause; in OffSchedule and ErrorDB the menu item is
      ' greyed out.
      mnuPause.Enabled = (GGlobal.AppState = GDeclaration.eState.EStateRun Or GGlobal.AppState = GDeclaration.eState.EStatePause)
   End Sub

   Public Sub ExitTsk()
      ' Only raises the flag; the loop in Run notices it, closes the database and disposes the
      ' tray icon.
      bExitApp = True
   End Sub

End Class
