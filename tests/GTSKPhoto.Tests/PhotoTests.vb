Imports System.Data.Odbc
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' GTSKPhoto as its start runs it (Init, then Run with its timer) on a private runtime folder, against
''' the SD370 and G7 databases of db/start.sh.
''' </summary>
Public Class PhotoTests
   Implements IDisposable
   ''' <summary>
   ''' xUnit builds a new instance for each test, so each test gets its own folder, made unique by
   ''' the GUID and removed in Dispose.
   ''' </summary>
   Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gtskphoto-" & Guid.NewGuid().ToString("N"))
   ''' <summary>
   ''' The bytes written as the photo file; they are compared with bmps to prove they are stored
   ''' unchanged.
   ''' </summary>
   Private ReadOnly Jpeg As Byte() = {&HFF, &HD8, &HFF, &HE0, 1, 2, 3, 0, 39, &HFF, &HD9}

   ''' <summary>
   ''' Opens a new ODBC connection for each call and serves updates as well as selects; several
   ''' statements separated by ";" go in one batch.
   ''' </summary>
   Private Shared Function Query(ByVal dsn As String, ByVal sql As String) As DataTable
      Dim t As New DataTable
      Using c As New OdbcConnection("DSN=" & dsn)
         c.Open()
         Using a As New OdbcDataAdapter(sql, c)
            a.Fill(t)
         End Using
      End Using
      Return t
   End Function

   ''' <summary>
   ''' Builds the photo folders under Root\shared, the path that GData.ini names as SharedPath.
   ''' </summary>
   Private Function Folder(ByVal name As String) As String
      Return Path.Combine(Root, "shared", "Photo", name)
   End Function

   ''' <summary>Writes the runtime folder with the given time window and starts GTSKPhoto's Init.</summary>
   Private Sub Start(ByVal timeWindow As String, Optional ByVal useOcc As Boolean = False)
      ' The original value is where GTSKPhoto.msg is copied from, and it is put back in the
      ' Finally block.
      Dim repo As String = Environment.GetEnvironmentVariable("SUITE_RUNTIME")
      Directory.CreateDirectory(Path.Combine(Root, "ini"))
      Directory.CreateDirectory(Path.Combine(Root, "msg"))
      For Each d In {"Control", "ControlImport", "ControlSkip", "Export"}
         Directory.CreateDirectory(Folder(d))
      Next
      File.Copy(Path.Combine(repo, "msg", "GTSKPhoto.msg"), Path.Combine(Root, "msg", "GTSKPhoto.msg"), True)
      File.WriteAllText(Path.Combine(Root, "ini", "GData.ini"), "[Database]" & vbLf & "DSN=G7" & vbLf & "[Config]" & vbLf & "CompanyCode=01" & vbLf & "SharedPath=" & Path.Combine(Root, "shared") & vbLf)
      ' bect 3, adnr 44, grnr 9 and btyp 2 reappear in the first test's row; Timer is 100 so a run
      ' polls often; export target 1 is the Export folder.
      File.WriteAllText(Path.Combine(Root, "ini", "GTSKPhoto.ini"), String.Join(vbLf,
         "[Database]", "Message=msg\GTSKPhoto.msg", "[UAF]", "bect=3", "adnr=44", "grnr=9", "btyp=2",
         "[Config]", "Timer=100", "DSN=SD370", "batch=True", "time=" & timeWindow, "[Export]", "1=" & Folder("Export")))
      ' UseOcc is set only for the length of Init and reset in Finally, so Init must read it then;
      ' the 77 matches the region in the OCC test's file names.
      Query("G7", "UPDATE SDCommonConfig SET UseOcc=" & If(useOcc, 1, 0) & ", RegionId=77")
      ' Empties the tables so that every row count asserted afterwards comes from this run alone.
      Query("SD370", "DELETE FROM UAF; DELETE FROM GKI; DELETE FROM GGR; DELETE FROM PPO")
      ' Init reads its ini and msg files under SUITE_RUNTIME, so Root is used only while Init
      ' runs.
      Environment.SetEnvironmentVariable("SUITE_RUNTIME", Root)
      Try
         GGlobal.TSK = New GGTSKPhoto
         GGlobal.MIZ = New SD350
         ' A test may call Start twice; each call makes a new GGTSKPhoto and SD350 and clears the
         ' tables again.
         Assert.True(GGlobal.TSK.Init())
      Finally
         Environment.SetEnvironmentVariable("SUITE_RUNTIME", repo)
         Query("G7", "UPDATE SDCommonConfig SET UseOcc=0, RegionId=0")
      End Try
   End Sub

   ''' <summary>Runs the tray program until done() holds (or 10 s pass), then quits it as its menu does.</summary>
   Private Sub RunUntil(ByVal done As Func(Of Boolean))
      ' Run blocks until ExitTsk, so it runs on its own thread while this thread polls.
      Dim runner As New Thread(Sub() GGlobal.TSK.Run())
      runner.Start()
      Dim limit As Date = Now.AddSeconds(10)
      ' The 10 s limit stops a condition that never comes true from hanging the suite; the
      ' assertions then report the failure.
      Do Until done() OrElse Now > limit
         Thread.Sleep(100)
      Loop
      ' Gives the run 300 ms past done() before it is stopped, so steps after the one done()
      ' watches can finish.
      Thread.Sleep(300)
      GGlobal.TSK.ExitTsk()
      ' Waits for Run to return, so the asserts read a stopped program.
      runner.Join()
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      Directory.Delete(Root, True)
   End Sub

   Private Function Rows() As DataTable
      Return Query("SD370", "SELECT chid, rsnr, gsnr, kanr, esnr, vfdt, bect, adnr, grnr, btyp, psnr, dcid, bmps FROM UAF")
   End Function

   <Fact>
   Public Sub A_control_photo_lands_in_UAF_and_is_exported()
      Start("")
      File.WriteAllBytes(Path.Combine(Folder("Control"), "CAM_01_12_3_5-AB7_42_20261231.JPG"), Jpeg)
      RunUntil(Function() File.Exists(Path.Combine(Folder("Export"), "CAM_01_12_3_5-AB7_42_20261231.JPG")))
      Dim t As DataTable = Rows()
      Assert.Equal(1, t.Rows.Count)
      Dim r As DataRow = t.Rows(0)
      ' CAM_01_12_3_5-AB7_42_20261231 gives chid 5, rsnr AB7, gsnr 12, kanr 3, esnr 42, psnr
      ' "5-12-3-42" and dcid "5-AB7"; bect, adnr, grnr and btyp come from [UAF].
      Assert.Equal({"5", "AB7", "12", "3", "42", "3", "44", "9", "2", "5-12-3-42", "5-AB7"},
         {r("chid"), r("rsnr"), r("gsnr"), r("kanr"), r("esnr"), r("bect"), r("adnr"), r("grnr"), r("btyp"), r("psnr"), r("dcid")}.Select(Function(o) CStr(o)).ToArray())
      ' The name carries 20261231, and vfdt is the day after it.
      Assert.Equal(#1/1/2027#, CDate(r("vfdt")))
      Assert.Equal(Jpeg, CType(r("bmps"), Byte()))
      Assert.False(File.Exists(Path.Combine(Folder("Control"), "CAM_01_12_3_5-AB7_42_20261231.JPG")))
   End Sub

   <Fact>
   Public Sub An_import_photo_replaces_the_row_of_the_same_key_and_is_deleted_and_a_bad_name_is_skipped()
      Start("")
      Dim name As String = Path.Combine(Folder("ControlImport"), "P_1_7_8_2-ZZ1_5_20270101.JPG")
      File.WriteAllBytes(name, {1, 2, 3})
      ' A name with no fields to decode is moved to ControlSkip, not loaded.
      File.WriteAllBytes(Path.Combine(Folder("ControlImport"), "nodecode.JPG"), Jpeg)
      RunUntil(Function() Not File.Exists(name))
      Assert.True(File.Exists(Path.Combine(Folder("ControlSkip"), "nodecode.JPG")))
      Start("")
      File.WriteAllBytes(name, Jpeg)
      RunUntil(Function() Not File.Exists(name))
      Dim t As DataTable = Rows()
      Assert.Equal(1, t.Rows.Count)
      Assert.Equal(Jpeg, CType(t.Rows(0)("bmps"), Byte()))
      ' Photos from ControlImport are loaded but not copied to Export.
      Assert.Empty(Directory.GetFiles(Folder("Export")))
   End Sub

   ''' <summary>
   ''' At 10:15, Window(1, 2) gives "11:15-12:15" with now outside it, and Window(2, 1) gives
   ''' "12:15-11:15", which wraps past midnight with now inside.
   ''' </summary>
   Private Shared Function Window(ByVal fromHours As Integer, ByVal toHours As Integer) As String
      Return Now.AddHours(fromHours).ToString("HH:mm") & "-" & Now.AddHours(toHours).ToString("HH:mm")
   End Function

   <Fact>
   Public Sub Photos_wait_outside_the_time_window_and_load_inside_one_across_midnight()
      Start(Window(1, 2))
      Dim name As String = Path.Combine(Folder("Control"), "CAM_01_12_3_5-AB7_42_20261231.JPG")
      File.WriteAllBytes(name, Jpeg)
      ' Outside the window the program reports EStateOffSchedule and leaves the photo in Control.
      RunUntil(Function() GGlobal.AppState = GDeclaration.eState.EStateOffSchedule)
      Assert.Equal(GDeclaration.eState.EStateOffSchedule, GGlobal.AppState)
      Assert.Equal(0, Rows().Rows.Count)

      ' Start after end: the window runs from start through midnight to end, and now is inside it.
      Start(Window(2, 1))
      File.WriteAllBytes(name, Jpeg)
      RunUntil(Function() Not File.Exists(name))
      Assert.Equal(1, Rows().Rows.Count)
   End Sub

   <Fact>
   Public Sub OCC_photos_take_kanr_gsnr_and_grnr_from_the_workstation_mapping()
      Start("", useOcc:=True)
      ' P_1_77_8_2 names region 77 and workstation 8; GKI (610, 8, 31) gives kanr 610 and grnr 31,
      ' GGR (31, 501, 1) gives gsnr 501, and psnr becomes "77-8-5".
      Query("SD370", "INSERT INTO PPO VALUES (1); INSERT INTO GGR VALUES (31, 501, 1); INSERT INTO GKI VALUES (610, 8, 31)")
      GGlobal.MIZ.CloseDB()
      Dim mapped As String = Path.Combine(Folder("ControlImport"), "P_1_77_8_2-ZZ1_5_20270101.JPG")
      ' Workstation 9 has no GKI row, so this photo goes to ControlSkip.
      Dim unmapped As String = Path.Combine(Folder("ControlImport"), "P_1_77_9_2-ZZ2_5_20270101.JPG")
      File.WriteAllBytes(mapped, Jpeg)
      File.WriteAllBytes(unmapped, Jpeg)
      RunUntil(Function() Not File.Exists(mapped) AndAlso Not File.Exists(unmapped))
      Dim r As DataRow = Rows().Rows(0)
      Assert.Equal({"610", "501", "31", "77-8-5"}, {CStr(r("kanr")), CStr(r("gsnr")), CStr(r("grnr")), CStr(r("psnr"))})
      Assert.True(File.Exists(Path.Combine(Folder("ControlSkip"), "P_1_77_9_2-ZZ2_5_20270101.JPG")))
   End Sub
End Class
