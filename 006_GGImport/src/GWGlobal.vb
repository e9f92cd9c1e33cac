' Runs a batch of imports and writes each parsed record to the database through a worker chosen by
' the import type. RunBatch gathers the batch's imports and runs each through RunImport, which
' runs before-run tasks, BasicRunImport and after-run tasks. BasicRunImport opens transactions
' according to the batch atomicity, resolves the input path and feeds each record through
' building, translation, InitField and an insert, update or delete. Initialize creates the
' module-level state at the start of RunBatch, and every method here shares it: the current Batch,
' Import and Line, the per-import counts, the line number, and the builder and next-code caches.
' At the end an HTML summary is written, the XML data report node is closed, and Terminate
' releases the run's lists and current objects.
Option Strict Off
Imports System.IO
Imports System.Text
Imports GBasic
Imports Microsoft.VisualBasic.Compatibility

Module GWGlobal

  'Local variables
  Private Const PRBNBMIN As Short = 50

  ''' <summary>
  ''' Per-import counts. BasicRunImport resets them, the Make*Operation methods increment them, and
  ''' EndTransaction copies them into the Import for the summary.
  ''' </summary>
  Private nbInsert As Integer
  Private nbUpdate As Integer
  Private nbDelete As Integer

  ''' <summary>
  ''' The batch being run, the import being processed (also the loop variable of RunBatch's For
  ''' Each) and that import's line layout, whose ColImpList holds the fields of one record.
  ''' </summary>
  Private Batch As GBatch
  Private Import As GImport
  Private Line As GLine

  'Working files
  Private frmWrk As frmWorking

  'Working collection
  Private ImportList As GCollectionGImport
  ''' <summary>
  ''' Workers holding an open batch-wide transaction, keyed by GetBaseId, so that each base opens
  ''' only one transaction for the whole batch.
  ''' </summary>
  Private TransWorkerList As GCollectionGWTInterface
  ''' <summary>
  ''' Builders loaded during the run, keyed by code, so each builder is fetched once.
  ''' IncreaseCounters advances their counter items and SaveCounters persists them.
  ''' </summary>
  Private BuilderList As GCollectionGBuilder
  ''' <summary>
  ''' Every worker used in the run, one per import. Each receives EndRun once all imports have
  ''' succeeded.
  ''' </summary>
  Private WorkerList As GCollectionGWTInterface
  ''' <summary>
  ''' Next-number caches keyed by cash desk code. An entry is seeded from the database on first
  ''' request and then advanced by IncreaseCounters after each successful insert.
  ''' </summary>
  Private ClientCodeList As GCollectionGBString
  Private OrderCodeList As GCollectionGBString
  Private FamilyCodeList As GCollectionGBString
  Private PaymentOrderList As GCollectionGBString

  ''' <summary>
  ''' Number of the file line being read. ExtractFromFile resets it to 0 and uses it in error
  ''' details and truncation traces.
  ''' </summary>
  Private lineNum As Integer
  ''' <summary>
  ''' Set when an insert found a duplicate and the record was skipped; BasicRunImport then traces a
  ''' warning for the import.
  ''' </summary>
  Private ObjNotUpdated As Boolean

  ''' <summary>
  ''' Archive folder named after the archive path, the batch code and the start time; it stays empty
  ''' when archiving is off.
  ''' </summary>
  Private PathArchive As String
  ''' <summary>
  ''' Path resolved by SetCurrentFilePath for the current import. Initialize clears it once per run,
  ''' so EFPTUseCurrent can reuse the previous import's path.
  ''' </summary>
  Private CurrentFilePath As String

  ''' <summary>
  ''' Message keys looked up in the EGGIMPGWGlobal domain to compose the missing-separator error.
  ''' </summary>
  Private Enum EWorker
    EInvalidFormat
    EMissingSeparator
    EObjNotUpdated
  End Enum
  ''' <summary>
  ''' Runs every import of pBatch in order and returns False when the archive folder, an import or a
  ''' worker's EndRun fails. All imports are collected into ImportList before any runs, so NumOrder
  ''' and Count are known up front; EndTransaction relies on this to end batch-wide transactions
  ''' only at the last import. The summary and report are still written after a failed import.
  ''' </summary>
  Public Function RunBatch(ByRef pBatch As GBatch) As Boolean
    Dim ImportFound As Boolean
    Dim StartTime As GBDate
    Dim EndTime As GBDate
    Dim fMakeDir As Boolean

    StartTime = New GBDate
    EndTime = New GBDate
    ' Starts True and also serves as the overall success flag of the run, not only as the result
    ' of creating the directory.
    fMakeDir = True
    StartTime.Value = Now

    ' The form is created only if missing, so a form already set by RunNotAutomatic is reused.
    if frmWrk Is Nothing then
      frmWrk = New frmWorking
    end if

    Batch = pBatch

    ' Must run before the archive setup, because it replaces TraceFile, SummaryFile and
    ' DataReportFile with new objects that the Init calls below configure.
    Initialize()

    ' Archiving needs both a non-empty path and a non-zero content setting. For example, path
    ' "D:\Arch" and code "B1" give "D:\Arch\B1-" followed by the start time turned into a folder
    ' name by DateToDir.
    If Batch.ArchivePath.Value <> "" And Batch.ArchiveContent <> 0 Then
      frmWrk.DisplayStatus(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMArchiveCreating, True) & "...")
      Batch.Trace(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMArchiveCreating, True))

      PathArchive = Batch.ArchivePath.Value & "\" & Batch.Code.Value
      PathArchive = PathArchive & "-" & GGlobal.MBatch.DateToDir(StartTime.DateTimeFormatString())

      ' Only the file types the batch archives are given a path inside the archive folder.
      If Batch.IsFileArchived(GDeclaration.EFileType.EHFTSummary) Then
        GGlobal.SummaryFile.Init( PathArchive & "\Summary.html")
      End If
      If Batch.IsFileArchived(GDeclaration.EFileType.EHFTTrace) Then
        GGlobal.TraceFile.Init( PathArchive & "\Trace.txt")
      End If
      If Batch.IsFileArchived(GDeclaration.EFileType.EHFTDataReport) Then
        GGlobal.DataReportFile.Init( PathArchive & "\DataReport.xml")
      End If

      If fMakeDir Then
        fMakeDir = GBasicGBGlobal_definst.GB.MakeDirectory(PathArchive)
      End If
      frmWrk.DisplayStatus("")

      ' When the directory cannot be created, the error is traced and the function returns at
      ' once, without running imports, writing a summary or calling Terminate.
      If Not fMakeDir Then
        GBasicGBGlobal_definst.GB.Error.Level = gc_ErrError
        Batch.TraceError(0)
        RunBatch = False
        Exit Function
      End If
    End If

    ' In a simulation the translated simulation message is appended in parentheses to the start
    ' trace.
    Batch.Trace(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMStartWork, True) & IIf(Batch.Simulation.Value, " (" & GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMSimulation, False)) & ")", ""))

    'Open report file
    GGlobal.DataReportFile.WriteLine( "<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
    ' Opens the batch node after the XML declaration. WriteEndDataReportNode closes it after all
    ' imports, so import and object nodes nest inside it.
    Batch.WriteDataReportNode()

    ' A simulation forces batch atomicity. All writes then share the batch-wide transactions,
    ' which EndTransaction ends with commit And Not Simulation (False), and SaveCounters is
    ' skipped.
    if Batch.Simulation.Value Then Batch.Atomicity = GDeclaration.EAtomicity.EABatch

    '''' Initialize Import Cursor 
    ImportFound = Batch.FindFirstImport(Import)
    While ImportFound
      ImportList.Add(Import, Nothing, Nothing, Nothing)
      Import.NumOrder = ImportList.Count
      Import = New GImport
      ImportFound = Batch.FindNextImport(Import)
    End While

    ' Reuses the module-level Import as loop variable, so RunImport and every helper see the
    ' current import through it. The first failing import stops the loop and later imports are not
    ' run.
    For Each Import In ImportList
      ' Loads the import's tasks so that RunImport can run its before-run and after-run tasks.
      Import.GetAllTaskImp()
      fMakeDir = RunImport()
      If Not fMakeDir Then
        Exit For
      End If
    Next Import

    If fMakeDir Then
      ' EndRun is called only when every import succeeded, and the first worker that fails it
      ' stops the loop.
      For Each Worker As GWTInterface In workerlist
        fMakeDir = Worker.EndRun
        If Not fMakeDir Then Exit For
      Next Worker
    End If
    If Not fMakeDir Then
      ' A cash state that the failed run left connected (line atomicity ends no transaction) is rolled back.
      GSaleGSLGlobal_definst.GSL.DisconnectSCashState()
      Batch.TraceError(0)
    End If

    EndTime.Value = Now
    ' Written before Terminate because WriteSummary reads ImportList and each import's counts.
    WriteSummary(Batch, StartTime, EndTime, fMakeDir)

    Batch.WriteEndDataReportNode()

    Batch.Trace(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMEndWork, True))

    Terminate()

    RunBatch = fMakeDir
  End Function

  ''' <summary>
  ''' Manual mode: builds a new working form, gives it the batch and shows it modally. Returns True
  ''' once the dialog closes, whatever happened inside it.
  ''' </summary>
  Public Function RunNotAutomatic(ByRef Batch As GBatch) As Boolean
    ' Init
    frmWrk = new frmWorking
    frmWrk.Batch = Batch
    frmWrk.ShowDialog()

    RunNotAutomatic = True
  End Function


  ''' <summary>
  ''' Runs one import: tasks marked before-run, then BasicRunImport, then tasks marked after-run.
  ''' Returns False if the line layout is not found, a before-run task fails or the extraction
  ''' fails. A failing after-run task is only traced, and the import still counts as a success.
  ''' </summary>
  Private Function RunImport() As Boolean
    Dim fRet As Boolean

    Import.Trace(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMStartWork, True))
    Import.WriteDataReportNode()

    ' The line layout is looked up by company and line code; GetAllColImp then loads its fields
    ' into ColImpList.
    fRet = Line.Find(Import.CompanyCode , Import.Line_Code)
    if fRet Then
      Line.GetAllColImp()

      If fRet Then fRet = RunAllTasks (Import , GDeclaration.ETaskStartType.ETSTBeforeRun)
      If fRet Then
        fRet = BasicRunImport()
      End If
      If fRet Then
        fRet = RunAllTasks (Import , GDeclaration.ETaskStartType.ETSTAfterRun)
        ' An after-run task failure is traced with error level 1, and fRet is set back to True so
        ' that RunBatch goes on with the next import.
        if not fRet then
          GGIMPI.Error.Level = 1
          Import.TraceError(0)
          fRet = True
        End if
      End If

    End If

    if not fRet then
      ' The failure is traced with the current lineNum, so a parse or write error points at the
      ' file line being read.
      Import.TraceError(lineNum)
    end if

    Import.WriteEndDataReportNode()
    Import.Trace(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMEndWork, True))

    RunImport = fRet


  End Function
  ''' <summary>
  ''' Splits a field value into a ticket code and a usage through GTicketCodeUsage. The code goes
  ''' into TicketCode via SetFieldText and the usage into Unit via SetFieldNum, both using a clone
  ''' of CurField. A blank or all-space value leaves both outputs unchanged and returns True.
  ''' </summary>
  Public Function SetFieldTicket(ByRef CurField As GColImp, ByRef TicketCode As GBString, ByRef Unit As Short) As Boolean
    Dim fRet As Boolean
    Dim aFld As GColImp
    Dim aTicketCodeUsage As GTicketCodeUsage
    Dim tmpNum As Object

    fRet = True

    If CStr(CurField.Value.Value).Trim() <> "" Then

      aFld = CurField.Clone()
      aTicketCodeUsage = New GTicketCodeUsage("" , CStr(CurField.Value.Value).Trim())
      aFld.Value.Value = aTicketCodeUsage.Code

      If fRet Then fRet = SetFieldText(aFld , TicketCode)

      aFld.Value.Value = CStr(aTicketCodeUsage.Usage)

      If fRet Then
        ' SetFieldNum picks its conversion from the runtime type of its Object argument. Unit is
        ' therefore boxed as a Short, converted with CShort, and unboxed back.
        tmpNum = Unit
        fRet = SetFieldNum(aFld , tmpNum)
        Unit = tmpNum
      End If

      aTicketCodeUsage =  Nothing

    End If

    SetFieldTicket = fRet

  End Function

  ''' <summary>
  ''' Converts with CBool, so "True", "False" and numeric text all work ("0" gives False, any other
  ''' number True). A value that cannot be converted is recorded as a conversion error naming the
  ''' bit data type, and the function returns False.
  ''' </summary>
  Public Function SetFieldBoolean(ByRef CurField As GColImp, ByRef DBField As GBBoolean) As Boolean
    On Error GoTo Trap

    DBField.Value = CBool(CurField.Value.Value)

    SetFieldBoolean = True
    Exit Function
Trap:
    GGIMPI.Error.InitWithString("Convertion impossible" , _
                                gc_ErrError , _
                                "GWGlobal" , _
                                "SetFieldBoolean" , _
                                CurField.Value.Value & "->" & GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDDataType, EDataType.EDTBit), _
                                Err.Description , _
                                Err.Number , _
                                "")
    SetFieldBoolean = False

  End Function
  ''' <summary>
  ''' An empty value sets the date to null. Without a batch culture the text is parsed by CDate
  ''' using the current culture; otherwise GBDate.StringToDate parses it with the batch culture
  ''' name. Parse failures are trapped and recorded as conversion errors.
  ''' </summary>
  Public Function SetFieldDate(ByRef CurField As GColImp, ByRef DBField As GBDate) As Boolean

    On Error GoTo Trap

    If CurField.Value.Value = "" Then
      DBField.SetDateNull()
    Else
      If Batch.CultureName.Value = "" Then
        DBField.Value = CDate(CurField.Value.Value)
      Else
        DBField.Value = GBDate.StringToDate(CurField.Value.Value,Batch.CultureName.Value)
      End If
    End If

    SetFieldDate = True
    Exit Function
Trap:
    GGIMPI.Error.InitWithString("Convertion impossible" , _
                                gc_ErrError , _
                                "GWGlobal" , _
                                "SetDBFieldDate" , _
                                CurField.Value.Value & "->" & GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDDataType, EDataType.EDTDate), _
                                Err.Description , _
                                Err.Number , _
                                "")
    SetFieldDate = False

  End Function

  ''' <summary>
  ''' Copies a field value into DBField and enforces the declared length of text fields. Longer text
  ''' is trimmed and cut to Length, a warning is traced on the current line and TextTruncated is
  ''' set. With AllowTruncate False, a length overflow error is recorded instead and DBField is left
  ''' unchanged. For example, Length 10 and "  ABCDEFGHIJKL " give "ABCDEFGHIJ". Values of other
  ''' data types are copied unchanged.
  ''' </summary>
  Public Function SetFieldText(ByRef CurField As GColImp, ByRef DBField As GBString, Optional ByVal AllowTruncate As Boolean = True) As Boolean

    If CurField.RefInfo.DataType = EDTText Then

      If Len(Trim(CurField.Value.Value)) > CurField.RefInfo.Length Then
        If AllowTruncate Then
          GBasicGBGlobal_definst.GB.Error.InitWithString( GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMTextTruncated, True), gc_WarningLevel, "GWGlobal", "SetDBFieldText", CurField.RefInfo.Label, "", 0, "")
          Import.TraceError(lineNum)
          CurField.TextTruncated = True
          CurField.Value.Value = Left(Trim(CurField.Value.Value), CurField.RefInfo.Length)
        Else
          GBasicGBGlobal_definst.GB.Error.InitWithString( GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrFieldLengthOverFlow, True), gc_ErrError, "GWGlobal", "SetDBFieldText", CurField.RefInfo.Label, "", 0, "")
          SetFieldText = False
          Exit Function
        End If
      Else
        ' Text that fits is left untrimmed, leading and trailing spaces included.
        CurField.TextTruncated = False
      End If

      ' A value that fits a length-5 text field is trimmed and upper-cased, so " fr-fr" becomes
      ' "FR-FR".
      If CurField.RefInfo.Length = 5 Then 'Language Code
        CurField.Value.Value = CurField.Value.Value.Trim()
        CurField.Value.Value = CurField.Value.Value.ToUpper()
      End If
    End If

    DBField.Value = CurField.Value.Value

    SetFieldText = True

  End Function
  ''' <summary>
  ''' Converts the field text according to the runtime type of DBField, so callers must pass a boxed
  ''' value of the target type. Primitive targets are replaced, while a GBDouble gets its Value set.
  ''' Double and GBDouble use the batch culture when one is set; the other types use VB conversions.
  ''' An enum target receives an Integer. Overflow (for example "300" into a Byte), bad text and
  ''' unsupported types all end at Trap and return False.
  ''' </summary>
  Public Function SetFieldNum(ByRef CurField As GColImp, ByRef DBField As Object) As Boolean
    On Error GoTo Trap

    If TypeOf DBField Is Short Then
      DBField = CShort(CurField.Value.Value)
    ElseIf TypeOf DBField Is Integer Then
      DBField = CInt(CurField.Value.Value)
    ElseIf TypeOf DBField Is Double Then
      If batch.CultureName.Value = "" Then
        DBField = CDbl(CurField.Value.Value)
      Else
        DBField = GBDouble.StringToDouble( CurField.Value.Value , batch.CultureName.Value)
      End If
    ElseIf TypeOf DBField Is Long Then
      DBField = CLng(CurField.Value.Value)
    ElseIf TypeOf DBField Is Single Then
      DBField = CSng(CurField.Value.Value)
    ElseIf TypeOf DBField Is Byte Then
      DBField = CByte(CurField.Value.Value)
    ElseIf TypeOf DBField Is GBDouble Then
      If Batch.CultureName.Value = "" Then
        DBField.Value = CDbl(CurField.Value.Value)
      Else
        DBField.Value = GBDouble.StringToDouble( CurField.Value.Value , Batch.CultureName.Value)
      End if
    ElseIf TypeOf DBField Is System.Enum Then
      DBField = CInt(CurField.Value.Value)
    Else
      GoTo Trap
    End If

    SetFieldNum = True

    Exit Function
Trap:
    GGIMPI.Error.InitWithString("Convertion impossible" , _
                                gc_ErrError , _
                                "GWGlobal" , _
                                "SetFieldNum" , _
                                CurField.RefInfo.Label & ": " & CurField.Value.Value & "->" & GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDDataType,EDataType.EDTNum), _
                                Err.Description , _
                                Err.Number , _
                                "")
    SetFieldNum = False

  End Function

  Public Function GetCurrentFilePath() As String
    GetCurrentFilePath = CurrentFilePath
  End Function

  ''' <summary>
  ''' Sets CurrentFilePath from the import's FilePathType. Asked prompts through the form and is
  ''' refused in automatic mode. Fixed takes FilePath as is, and UseCurrent keeps the path of the
  ''' previous import in this run. Built treats FilePath as a builder code: the builder is loaded,
  ''' checked as a path builder and evaluated against a new GLine rather than the import's line.
  ''' That builder is not added to BuilderList, so SaveCounters does not persist its counters. Any
  ''' other type fails.
  ''' </summary>
  Private Function SetCurrentFilePath( ByRef Import As GImport) As Boolean

    Dim fRet As Boolean
    Dim aBuilder As New GBuilder
    Dim aField As New GColImp

    fRet = True

    Select Case Import.FilePathType
      Case GDeclaration.EFilePathType.EFPTAsked
        if Automatic then
          fRet = false
          GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrNotAllowedInAutomatic, True) , _
                                      gc_ErrError , _
                                      "GWGlobal" , _
                                      "SetCurrentFilePath" , _
                                      "" , _
                                      "" , _
                                      0 , _
                                      "")
        end if

        ' The import's path is offered as the starting value and the chosen path is written into
        ' CurrentFilePath. A False result fails the import.
        if fRet then fRet = frmWrk.AskFilePath(Import.FilePath.Value , CurrentFilePath)

      Case GDeclaration.EFilePathType.EFPTFixed
        CurrentFilePath = Import.FilePath.Value
        fRet = True
      Case GDeclaration.EFilePathType.EFPTUseCurrent
        ' GetCurrentFilePath returns this same variable, so the path simply stays as it was.
        CurrentFilePath = GetCurrentFilePath()
        fRet = True

      Case GDeclaration.EFilePathType.EFPTBuilt

        fRet = aBuilder.Find( Import.CompanyCode , Import.FilePath)
        if not fRet then
          GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrBuilderNotFound, True) , _
                                  gc_ErrError , _
                                  "GWGlobal" , _
                                  "SetCurrentFilePath" , _
                                  Import.FilePath.Value , _
                                  "" , _
                                  0 , _
                                  "")

        end if

        If fRet Then
          fRet = aBuilder.GetAllItem()
        End If

        If fRet Then
          fRet = aBuilder.IsValidPathBuilder()
        End If


        If fRet Then
          fRet = GGlobal.MBuilder.BuildValue(aBuilder , New GLine , aField)
        End If

        If fRet Then
          CurrentFilePath = aField.Value.Value
        End If
      Case Else
        CurrentFilePath = ""
        GGIMPI.Error.InitWithString( "Non implémenté" , gc_ErrError , "SetCurrentFilePath" , "GWGlobal" , "" , "" , 0 , "" )
        fRet = False
    End Select


    SetCurrentFilePath = fRet

  End Function

  ''' <summary>
  ''' Creates new lists and output files for a run. The code caches are recreated, so each batch
  ''' seeds client, order, family and payment-order numbers from the database again on first use.
  ''' </summary>
  Private Sub Initialize()
    ImportList = New GCollectionGImport
    TransWorkerList = New GCollectionGWTInterface
    WorkerList = new GCollectionGWTInterface
    BuilderList = New GCollectionGBuilder
    ClientCodeList = New GCollectionGBString
    OrderCodeList = New GCollectionGBString
    FamilyCodeList = New GCollectionGBString
    PaymentOrderList = New GCollectionGBString
    GGlobal.TraceFile = New GFileTrace
    GGlobal.SummaryFile = New GFile
    GGlobal.DataReportFile = New GFile

    Import = New GImport
    Line = New GLine
    PathArchive = ""

    CurrentFilePath = ""

  End Sub

  ''' <summary>
  ''' Releases the run's lists and current objects. The code caches, output files and form stay
  ''' until the next Initialize.
  ''' </summary>
  Private Sub Terminate()
    ImportList = Nothing
    TransWorkerList = nothing
    WorkerList = nothing
    BuilderList = Nothing
    Batch = Nothing
    Import = Nothing
    Line = Nothing
  End Sub

  ''' <summary>
  ''' Runs one import in a fixed order: choose and check the worker, register it for EndRun, begin
  ''' extraction and the transaction, resolve the file path, then extract records. EndTransaction is
  ''' called whatever the outcome, with the extraction result as commit flag, so a path or parse
  ''' error still ends an opened transaction with commit False.
  ''' </summary>
  Private Function BasicRunImport() As Boolean
    Dim BaseFile As GBasicFile
    Dim O As Object
    Dim Worker As GWTInterface
    Dim fRet As Boolean

    BaseFile = New GBasicFile
    O = Nothing
    Worker = Nothing
    fRet = True
    ' Counts and the duplicate flag are reset so that they describe only this import.
    ObjNotUpdated = False

    nbInsert = 0
    nbUpdate = 0
    nbDelete = 0


    If fRet Then fRet = GetWorker( Line.TypeImp, Worker)
    If fRet Then
      fRet =  Worker.IsAllowed()
      if not fRet then
        GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage (GDeclaration.EErrGlobal.EGEErrWorkerNotAllowed, True) , _
                                    gc_ErrError , _
                                    "GWGlobal" , _
                                    "BasicRunImport" , _
                                    "" , _
                                    "" , _
                                    0 , _
                                    "")
      end if
    End If 
    If fRet Then
      ' Each import adds its own worker, since GetWorker builds a new instance. Three imports of
      ' the same type therefore mean three EndRun calls.
      WorkerList.Add(Worker, Nothing, Nothing, Nothing)
      ' O is the single object reused for every record of this import; Worker.InitObject is called
      ' on it before each record.
      O = Worker.GetNewObject()
    End If
    If fRet Then fRet = Worker.BeginExtract(Import)
    If fRet Then fRet = BeginTransaction(Worker)
    If fRet Then fRet = SetCurrentFilePath(Import)
    If fRet Then
      If Line.NeedsExtractFromFile() Then
        fRet = ExtractFromFile(O, Worker)
      Else
        fRet = ExtractFromLine(O, Worker)
      End If
    End If


    EndTransaction(Worker, fRet)
    If Worker IsNot Nothing Then
      Worker.EndExtract()
    End If
    ' After a successful import in which duplicates were skipped, a warning is traced at import
    ' level.
    If fRet And ObjNotUpdated Then
      GGIMPI.Error.Init(GGlobal.MMessage, 21, 2, gc_WarningLevel, "GWGlobal", "BasicRunImport", "", "", 0, "")
      Import.TraceError(0)
    End If


    ' The imported file is copied into the archive folder under its own name, overwriting any copy
    ' there. This happens even when the import failed, as long as a path was resolved.
    If Batch.IsFileArchived(GDeclaration.EFileType.EHFTFileImp) And CurrentFilePath <> "" Then
      BaseFile.Path = CurrentFilePath
      BaseFile.Copy(PathArchive & "\" & BaseFile.GetName(), True)
    End If

    frmWrk.DisplayStatus("")
    BasicRunImport = fRet

  End Function

  ''' <summary>
  ''' Opens CurrentFilePath twice: first to count lines for the progress bar, then to parse. Each
  ''' line in the selected range or section is split into the line's visible fields; the record then
  ''' goes through BuildAllValues, TranslateAllValues, InitAllValues and MakeDataOperation. The
  ''' first failure stops reading, and MakeErrInfo adds the line number to the error.
  ''' </summary>
  Private Function ExtractFromFile(ByRef O As Object, ByRef Worker As GWTInterface) As Boolean
    Dim ImpFile As GFileImp
    Dim basicfile As GBasicFile
    Dim TestLine As String
    Dim fRet As Boolean
    Dim FRemaining As GBString
    Dim NbLine As Integer
    dim DelimiterFound As Boolean
    Dim SkipLine As Boolean
    dim NbObject as Integer
    Dim RowIndex As Integer
    Dim FieldIndex As Short
    Dim FieldIndex2 As Short
    Dim CurField As GColImp
    Dim CurResultField As GColImp
    Dim NewLine As String
    Dim seprt As String

    ImpFile = New GFileImp
    basicfile = New GBasicFile
    FRemaining = New GBString
    TestLine = ""
    DelimiterFound = False
    fRet = True
    NbLine = 0
    lineNum = 0

    ' The first pass only counts lines. If the file cannot be opened, both passes are skipped and
    ' False is returned.
    fRet = ImpFile.Init( CurrentFilePath )

    If fRet Then
      While Not ImpFile.EndOfFile() 
        NbLine = NbLine + 1
        ImpFile.ReadLine( TestLine )
      End While 
    End If

    ImpFile.CloseFic() 

    ' In manual mode the bar is hidden and re-initialized only for files of at least PRBNBMIN
    ' lines, so a 49-line file runs with the bar hidden.
    If fRet And Not Automatic Then

      frmWrk.PrbBar_Hide()
      If NbLine >= PRBNBMIN Then
         frmWrk.PrbBar_Init( CInt( CSng( NbLine ) ) )
      End If
    End If

    If fRet Then 
      Import.Trace(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMOpenFile, True) & ": " & CurrentFilePath)
      fRet = ImpFile.Init(CurrentFilePath)
    End If
    If fRet Then
      Import.Trace(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMTreatingData, True) & ": " & GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDDataOperation, Import.DataOperation))

      RowIndex = CInt(IIf(Import.LastLineNumber = 0 , NbLine , Import.LastLineNumber))

      While fRet And Not ImpFile.EndOfFile() 
        fRet = ImpFile.ReadLine( TestLine )
        LineNum = LineNum + 1
        FRemaining.Value = TestLine

        SkipLine = False

        ' A FirstLineNumber above 0 selects lines by number within FirstLineNumber..RowIndex.
        ' Otherwise the first line equal to StartSectionTag (case-insensitive) opens the section
        ' and is itself skipped. Lines are then taken until one equals EndSectionTag, which stops
        ' reading the file; with no end tag the section runs to end of file.
        If Import.FirstLineNumber > 0 Then
          DelimiterFound = ( LineNum >= Import.FirstLineNumber And LineNum <= RowIndex )
        ElseIf DelimiterFound Then
          If Import.EndSectionTag.Value <> "" Then
            DelimiterFound = StrComp(TestLine, Import.EndSectionTag.Value, vbTextCompare) <> 0
            If Not DelimiterFound Then Exit While
          End If
        ElseIf StrComp(TestLine, Import.StartSectionTag.Value, vbTextCompare) = 0 Then 
          DelimiterFound = True
          SkipLine = True
        End If

        If DelimiterFound And Not SkipLine Then 

          NbObject = NbObject + 1

          Worker.InitObject(O)

          ' Fields are cut from FRemaining, the unread rest of the line. For each visible data
          ' field, the next visible field decides the cut. If it is a separator, the text before
          ' that separator's default value becomes the field; otherwise the field's Length
          ' characters are cut. With fields A, ";", B and line "12;xy", A gets "12" and B, having
          ' no visible field after it, gets the whole rest "xy".
          For FieldIndex = 1 To Line.ColImpList.Count
            CurField = Line.ColImpList.Item( FieldIndex )

            If CurField.RefInfo_Code <> GDeclaration.ERefInfoCode.ERISeparator And CurField.Visible.Value Then

              CurResultField = Nothing

              TestLine = FRemaining.Value
              NewLine = ""
              for FieldIndex2 = FieldIndex + 1 to Line.ColImpList.Count
                If Line.ColImpList.Item( FieldIndex2 ).Visible.Value Then
                  CurResultField = Line.ColImpList.Item( FieldIndex2 )
                  If CurResultField.RefInfo_Code = GDeclaration.ERefInfoCode.ERISeparator Then

                    seprt = GGlobal.TabToSQL(CurResultField.DefaultValue.Value)

                    FRemaining.Separate(seprt , TestLine , NewLine , CompareMethod.binary)
                    ' If TestLine still equals the whole remainder, the separator was not found
                    ' and the line fails as invalid format.
                    If TestLine = FRemaining.Value Then
                      GGIMPI.Error.InitWithString(GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPGWGlobal, EWorker.EInvalidFormat) & " (" & GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPGWGlobal, EWorker.EMissingSeparator) & ")" , _
                                                  gc_ErrError , _
                                                  "GWGlobal" , _
                                                  "BasicRunImport" , _
                                                  "" , _
                                                  "" , _
                                                  0 , _
                                                  "")
                      fRet = False
                      Goto Fin
                    End If
                  Else
                    ' With Length 0 nothing is cut: TestLine keeps the whole remainder and NewLine
                    ' stays empty, so this field takes the rest of the line.
                    If CurField.Length > 0 Then
                      FRemaining.Cut(CurField.Length, TestLine, NewLine)
                    End If
                  End If
                  Exit for
                End If
              Next FieldIndex2
              FRemaining.Value = NewLine
              CurField.Value.Value = TestLine

              ' Length also caps separator-delimited and last fields: Length 3 turns "ABCDE" into
              ' "ABC".
              If CurField.Length() > 0 Then
                CurField.Value.Value = Left( CurField.Value.Value , CurField.Length() )
              End If

              If fRet = False Then
                MakeErrInfo(CurField)
                GoTo Fin
              End If

            End If

            ' Runs for every field, hidden ones and separators included. A refused AskValue ends
            ' the file with an error.
            If CurField.Asked.Value Then
              fRet = CurField.AskValue()
              If fRet = False Then GoTo FinLoop
            End If

            ' An empty value falls back to DefaultValue, for hidden fields as well as blank
            ' columns. A separator field's own value thus becomes its separator text.
            If CurField.Value.Value = "" Then
              CurField.Value.Value = CurField.DefaultValue.Value
            End If

          Next FieldIndex


          ' Pipeline for each record: every field is built first, then every field translated,
          ' then all copied into O, then the write is done.
          If fRet Then fRet = BuildAllValues(Worker)
          If fRet Then fRet = TranslateAllValues(Worker)
          If fRet Then fRet = InitAllValues(Worker, O)
          If fRet Then fRet = MakeDataOperation(Worker, Import.DataOperation, O)

      FinLoop:
          ' The error details carry only the line number, because CurField is cleared before
          ' MakeErrInfo is called.
          If fRet = False Then

            CurField = Nothing

            MakeErrInfo(CurField)
            GoTo Fin
          End If

        End If

        ' Status text and progress are updated for every line read, whether or not it lies in the
        ' selected range.
        frmWrk.DisplayStatus( CStr( LineNum ) )
        frmWrk.PrbBar_SetValue( CInt( CSng( LineNum ) ) )
      End While

      Fin:
      ' Every exit from the second pass reaches this close, including the GoTo jumps and the exit
      ' at the end tag.
      ImpFile.CloseFic() 

    End If

    ExtractFromFile = fRet

  End Function

  ''' <summary>
  ''' Builds a single record from the line's hidden fields that map to database columns; visible
  ''' fields are ignored. Each field gets its asked or default value and is built, translated and
  ''' passed to InitField before the next field is touched. Later fields are therefore still unbuilt
  ''' and undefaulted when an earlier one is built. One data operation then runs on O.
  ''' </summary>
  Private Function ExtractFromLine(ByRef O As Object , ByRef Worker As GWTInterface) As Boolean
    Dim fRet As Boolean
    Dim CurField As GColImp
    Dim FieldIndex As Short

    fRet = True
    Worker.InitObject(O)

    For FieldIndex = 1 To Line.ColImpList.Count
      CurField = Line.ColImpList.Item( FieldIndex )
      If Not CurField.Visible.Value And CurField.RefInfo.IsDBRefInfo() Then

        If CurField.Asked.Value Then
          fRet = CurField.AskValue()
        End If

        If CurField.Value.Value = "" Then
          CurField.Value.Value = CurField.DefaultValue.Value
        End If

        If fRet Then fRet = BuildValue(CurField)

        If fRet Then fRet = CurField.Translate()
        If fRet Then fRet = Worker.InitField(CurField, O)
        If Not fRet Then
          Exit For
        End If
      End If
    Next FieldIndex

    If fRet Then fRet = MakeDataOperation(Worker, Import.DataOperation, O)
    ExtractFromLine = fRet
  End Function

  Private Sub MakeErrInfo(ByRef Field As GColImp)
    GGIMPI.Error.MoreDetails = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMFileLine, False) & " " & lineNum
  If not Field Is nothing then
    GGIMPI.Error.MoreDetails = GGIMPI.Error.MoreDetails & ", " & GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONColImp, True) & " " & Field.NumOrder & " (" & Field.RefInfo.Label & ")"
  End If
    GGIMPI.Error.Level = 0
  End Sub

  ''' <summary>
  ''' Batch atomicity opens one transaction per worker base id for the whole batch; the first import
  ''' using a base starts it and later ones reuse it. Import atomicity opens one transaction per
  ''' import. Line atomicity opens nothing here, because each write completes its own transaction
  ''' (see MakeDataOperation).
  ''' </summary>
  Private Function BeginTransaction(ByRef Worker As GWTInterface) As Boolean
    Dim fRet As Boolean
    fRet = True

    Select Case Batch.Atomicity
      Case GDeclaration.EAtomicity.EABatch
        If Not TransWorkerList.ExistItem(Worker.GetBaseId()) Then
          TransWorkerList.Add(Worker, Worker.GetBaseId(), Nothing, Nothing)
          fRet = Worker.BeginTransaction()
        End If
      Case GDeclaration.EAtomicity.EAImport
        fRet = Worker.BeginTransaction()
      Case GDeclaration.EAtomicity.EALine
        'Nothing to do
    End Select

    BeginTransaction = fRet
  End Function

  ''' <summary>
  ''' commit is the import's outcome. Counts are copied into the Import on success, and always under
  ''' line atomicity, where each record was completed as it was written. Under batch atomicity a
  ''' failure also zeroes the counts of every import. The return value is False if ending a
  ''' transaction or saving counters fails, and that error is traced.
  ''' </summary>
  Private Function EndTransaction(ByRef Worker As GWTInterface, ByRef commit As Boolean) As Boolean
    Dim TransWorker As Object
    Dim fRet As Boolean

    fRet = True

    If commit Or Batch.Atomicity = GDeclaration.EAtomicity.EALine Then
      Import.nbInsert = nbInsert
      Import.nbUpdate = nbUpdate
      Import.nbDelete = nbDelete
    End If

    If Worker IsNot Nothing Then
      Select Case Batch.Atomicity
        Case GDeclaration.EAtomicity.EABatch
          ' With three imports the batch-wide transactions stay open after imports 1 and 2 and are
          ' ended at NumOrder 3, or earlier at the first failing import. They commit only on
          ' success outside a simulation.
          If Import.NumOrder = ImportList.Count Or Not commit Then
            For Each TransWorker In TransWorkerList
              fRet = TransWorker.EndTransaction(commit And Not Batch.Simulation.Value)
              If Not fRet Then Exit For
            Next TransWorker
          End If
          If Not commit Then
            For Each CurImport As GImport In ImportList
              CurImport.nbInsert = 0 
              CurImport.nbUpdate = 0 
              CurImport.nbDelete = 0
            Next CurImport
          End If
        Case GDeclaration.EAtomicity.EAImport
          fRet = Worker.EndTransaction(commit)
        Case GDeclaration.EAtomicity.EALine
          'Nothing to do
      End Select

      ' Builder counters are saved only after a real commit: on a successful import under import
      ' atomicity, or at the successful last import under batch atomicity, and never in a
      ' simulation.
      If (Batch.Atomicity = GDeclaration.EAtomicity.EAImport Or (Batch.Atomicity = GDeclaration.EAtomicity.EABatch And Import.NumOrder = ImportList.Count)) AndAlso (commit And Not Batch.Simulation.Value) Then
        fRet = SaveCounters()
      End If
    End If
    If Not fRet Then
      Import.TraceError(0)
    End If

    EndTransaction = fRet
  End Function

  ''' <summary>
  ''' Persists every counter item of the cached builders through Update(True), stopping at the first
  ''' failure.
  ''' </summary>
  Private Function SaveCounters() As Boolean
    Dim fRet As Boolean
    fRet = True
    For Each CurBuilder As GBuilder In BuilderList
      For Each CurBuilderItem As GBuilderItem In CurBuilder.ItemList
        If CurBuilderItem.ItemType = GDeclaration.EBuilderItemType.EBITCounter Then
          fRet = CurBuilderItem.Update(True)
          If Not fRet Then Exit For
        End If
      Next CurBuilderItem
      If Not fRet Then Exit For
    Next CurBuilder

    SaveCounters = fRet
    
  End Function

  ''' <summary>
  ''' Returns a new worker for the import type. An unhandled type records an error naming the type
  ''' and returns False, leaving Worker unchanged.
  ''' </summary>
  Public Function GetWorker(ByRef TypeImp As GDeclaration.EImportType , ByRef Worker As GWTInterface) As Boolean


    GetWorker = True

    Select case TypeImp
      Case GDeclaration.EImportType.EITContractCustomer
        Worker = new GWTContractCustomer
      Case GDeclaration.EImportType.EITInfoList
        Worker = new GWTInfoList
      Case GDeclaration.EImportType.EITInfoListItem
        Worker = new GWTInfoListItem
      Case GDeclaration.EImportType.EITClient
        Worker = new GWTClient
      Case GDeclaration.EImportType.EITBadgeHisto
        Worker = new GWTBadgeHisto
      Case GDeclaration.EImportType.EITFamily
        Worker = new GWTFamily
      Case GDeclaration.EImportType.EITMember
        Worker = new GWTMember
      Case GDeclaration.EImportType.EITSCashState
        Worker = new GWTSCashState
      Case GDeclaration.EImportType.EITSOperation
        Worker = new GWTSOperation
      Case GDeclaration.EImportType.EITSSaleMoreInfo
        Worker = new GWTSSaleMoreInfo
      Case GDeclaration.EImportType.EITSPaymentMoreInfo
        Worker = New GWTSPaymentMoreInfo
      Case GDeclaration.EImportType.EITOrder
        Worker = New GWTOrder
      Case GDeclaration.EImportType.EITOrderOperation
        Worker = New GWTOrderOperation
      Case GDeclaration.EImportType.EITOrderMoreInfo
        Worker = New GWTOrderMoreInfo
      Case GDeclaration.EImportType.EITPaymentOrder
        Worker = New GWTPaymentOrder
      Case else   
        GGIMPI.Error.InitWithString("Type d'import non géré" , gc_ErrError , "GWGlobal" , "GetWorker" , GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDTypeImp, CShort(TypeImp)) , "" , 0 , "")
        GetWorker = False
    End Select

  End Function

  ''' <summary>
  ''' Passes every field of the line, hidden fields and separators included, to Worker.InitField in
  ''' list order, stopping at the first failure. MakeUpdateOperation also calls it after FindObject.
  ''' </summary>
  Private Function InitAllValues(ByRef Worker As GWTInterface, ByRef O As Object) As Boolean
    Dim CurField As GColImp
    Dim fRet As Boolean

   fRet = True


    For Each CurField In Line.ColImpList
      fRet = Worker.InitField(CurField, O)
      If Not fRet Then
        Exit For
      End If
    Next CurField

    InitAllValues = fRet


  End Function

  ''' <summary>
  ''' Every field's parsed value is saved into ExtractedValue before any builder runs, so the raw
  ''' text stays available after BuildValue. Fields are then built in list order, stopping at the
  ''' first failure.
  ''' </summary>
  Private Function BuildAllValues(ByRef Worker As GWTInterface)  As Boolean
    Dim CurField As GColImp
    Dim fRet As Boolean

    fRet = True

    For Each CurField In Line.ColImpList
      CurField.ExtractedValue.Value = CurField.Value.Value
    Next CurField

    For Each CurField In Line.ColImpList
      fRet = BuildValue(CurField)
      If Not fRet Then
        Exit For
      End If
    Next CurField

    BuildAllValues = fRet


  End Function

  ''' <summary>
  ''' Translates each field in list order and stops at the first failure.
  ''' </summary>
  Private Function TranslateAllValues(ByRef Worker As GWTInterface)  As Boolean
    Dim CurField As GColImp
    Dim fRet As Boolean

    fRet = True

    For Each CurField In Line.ColImpList
      fRet = CurField.Translate
      If Not fRet Then Exit For
    Next CurField

    TranslateAllValues = fRet

  End Function

  ''' <summary>
  ''' A field without a builder code is left as is and succeeds. A builder is loaded once per run,
  ''' by the cashier's company and the field's builder code, and cached in BuilderList, so counters
  ''' advanced by IncreaseCounters carry over to later records. A builder that cannot be found or
  ''' loaded is not cached and fails the field.
  ''' </summary>
  Private Function BuildValue(ByRef Field As GColImp) As Boolean
    Dim CurBuilder As GBuilder

    BuildValue = True

    If Field.Builder_Code.Value <> "" Then
      CurBuilder = BuilderList.FindItem(Field.Builder_Code.Value)
      If CurBuilder Is Nothing Then
        CurBuilder = New GBuilder
        BuildValue = CurBuilder.Find(GGIMPI.Cashier.CompanyCode , Field.Builder_Code)
        If BuildValue Then
          BuildValue = CurBuilder.GetAllItem()
        End If
        If BuildValue Then BuilderList.Add(CurBuilder, CurBuilder.Code.Value, Nothing, Nothing)
      End If

      If BuildValue Then BuildValue = Field.BuildValue(CurBuilder , Line)
    End If

  End Function

  ''' <summary>
  ''' Runs after each successful insert. Every cached builder counter moves to NextCounterValue, and
  ''' every next-code cache entry grows by one (an entry "42" becomes 43), including entries the
  ''' record did not use.
  ''' </summary>
  Private Sub IncreaseCounters()
    'Increase counters :
    Dim CurBuilder As GBuilder
    Dim CurBuilderItem As GBuilderItem

    For Each CurBuilder In BuilderList
      For Each CurBuilderItem In CurBuilder.ItemList
        If CurBuilderItem.ItemType = GDeclaration.EBuilderItemType.EBITCounter Then
            CurBuilderItem.CounterValue = CurBuilderItem.NextCounterValue
        End If
      Next CurBuilderItem
    Next CurBuilder


    For Each Str As GBString In ClientCodeList
      Str.Value = CInt(Str.Value) + 1
    Next Str

    For Each Str As GBString In OrderCodeList
      Str.Value = CInt(Str.Value) +1
    Next Str

    For Each Str As GBString In FamilyCodeList
      Str.Value = CInt(Str.Value) +1
    Next Str

    For each Str as GBString in PaymentOrderList
      Str.Value = CInt(Str.Value) +1
    next Str

  End Sub

  ''' <summary>
  ''' Writes the HTML summary: version, run mode with simulation note, user (manual mode only),
  ''' start and end times, duration and result. On failure the error table follows, then a table of
  ''' insert, update and delete counts for each import in ImportList.
  ''' </summary>
  Private Sub WriteSummary(ByRef Batch As GBatch, ByRef startRun As GBDate, ByRef EndRun As GBDate, ByRef success As Boolean)
    Dim CurImport As GImport
    Dim RunningTime As String
    Dim line1, line2, line3, line4 As String


    GGlobal.SummaryFile.WriteLine("<HTML>")

    GGlobal.SummaryFile.WriteLine("<style type=text/css>")
    GGlobal.SummaryFile.WriteLine(".head {")
    GGlobal.SummaryFile.WriteLine("COLOR: white;")
    GGlobal.SummaryFile.WriteLine("FONT-FAMILY: Verdana, Arial, Geneva;")
    GGlobal.SummaryFile.WriteLine("FONT-WEIGHT: bold;")
    GGlobal.SummaryFile.WriteLine(" FONT-SIZE: 12px;")
    GGlobal.SummaryFile.WriteLine("LINE-HEIGHT: 14px;")
    GGlobal.SummaryFile.WriteLine("}")
    GGlobal.SummaryFile.WriteLine(".line {")
    GGlobal.SummaryFile.WriteLine("COLOR: black;")
    GGlobal.SummaryFile.WriteLine("FONT-FAMILY: Verdana, Arial, Geneva;")
    GGlobal.SummaryFile.WriteLine(" FONT-SIZE: 12px;")
    GGlobal.SummaryFile.WriteLine("LINE-HEIGHT: 14px;")
    GGlobal.SummaryFile.WriteLine("}")
    GGlobal.SummaryFile.WriteLine("</style>")

    GGlobal.SummaryFile.WriteLine("<BODY bgcolor=#D5D6D7 topmargin=0 leftmargin=0 rightmargin=0 marginheight=0 marginwidth=0>")

    GGlobal.SummaryFile.WriteLine("<TABLE border=0 Width=100%  cellspacing=0 cellpadding=0 >")
    WriteSummaryTableHead(GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMResultTitle))
    line4 = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileVersion
    WriteSummaryTableRow("Version", line4)

    line2 = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMRunMode)
    line3 = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, IIf(Automatic , GDeclaration.ESummaryMessage.ESMAutomatic , GDeclaration.ESummaryMessage.ESMManual  )) & _
            IIf(Batch.Simulation.Value , " - " & GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMsg.GetGlobalMessage (GDeclaration.EGlobalMessage.EGMSimulation, False)) , "")
    WriteSummaryTableRow(line2, line3)
    If Not Automatic And GGIMPI.Cashier IsNot Nothing Then
      line1 = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMUser)
      line2 = GGIMPI.Cashier.Code.Value & " (" & GGIMPI.Cashier.Surname.Value & " " & GGIMPI.Cashier.Name.Value & ")"
      WriteSummaryTableRow(line1, line2)
    End If

    line1 = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMStartRun)
    line2 = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMEndRun)
    line3 = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMDRunDuration)

    WriteSummaryTableRow(line1, startRun.DateTimeFormatString())
    WriteSummaryTableRow(line2, EndRun.DateTimeFormatString())
    ' Subtracting the two OLE Automation dates gives a fraction of a day, formatted as a time:
    ' 0.0625 of a day shows "01:30:00".
    RunningTime = VB6.Format((EndRun.Value.ToOADate - startRun.Value.ToOADate), "hh:nn:ss")
    WriteSummaryTableRow(line3, RunningTime)
    line1 = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMResult)
    if success Then
      WriteSummaryTableRow(line1, GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMSuccess))
    Else
      WriteSummaryTableRow(line1, GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMFail))
    End If
    GGlobal.SummaryFile.WriteLine("</TABLE>")
    If Not success Then
      WriteSummaryError()
    End If

    GGlobal.SummaryFile.WriteLine("<TABLE border=0 Width=100% bgcolor=#D5D6D7 cellspacing=0 cellpadding=0 >")
    WriteSummaryTableHead(GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMBatchList), GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMInsert) , GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMUpdate) , GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSummary, GDeclaration.ESummaryMessage.ESMDelete))

    For Each CurImport In ImportList
      WriteSummaryTableRow(CurImport.Label.Value , CStr(CurImport.nbInsert) , CStr(CurImport.nbUpdate), CStr(CurImport.nbDelete))
    Next CurImport
    GGlobal.SummaryFile.WriteLine("</TABLE>")

    GGlobal.SummaryFile.WriteLine("</BODY>")
    GGlobal.SummaryFile.WriteLine("</HTML>")


  End Sub

  ''' <summary>
  ''' Header row: a spacer cell then four "head" cells. Missing columns default to &amp;nbsp so
  ''' every row stays five cells wide.
  ''' </summary>
  Private Sub WriteSummaryTableHead(Optional ByRef col1 As String = "&nbsp",Optional ByRef col2 As String = "&nbsp", Optional ByRef col3 As String = "&nbsp", Optional ByRef col4 As String = "&nbsp")
    GGlobal.SummaryFile.WriteLine("<TR bgcolor=#5f7ba3>")
    GGlobal.SummaryFile.WriteLine("<TD>&nbsp</TD>")
    GGlobal.SummaryFile.WriteLine("<TD><SPAN class=head>" & col1 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("<TD><SPAN class=head>" & col2 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("<TD><SPAN class=head>" & col3 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("<TD><SPAN class=head>" & col4 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("</TR>")
  End Sub

  ''' <summary>
  ''' Data row in the same five-cell layout as the header, with fixed widths for the first four
  ''' cells.
  ''' </summary>
  Private Sub WriteSummaryTableRow(Optional ByRef col1 As String = "&nbsp", Optional ByRef col2 As String = "&nbsp",Optional ByRef col3 As String = "&nbsp", Optional ByRef col4 As String = "&nbsp")
    GGlobal.SummaryFile.WriteLine("<TR>")
    GGlobal.SummaryFile.WriteLine("<TD width=10>&nbsp</TD>")
    GGlobal.SummaryFile.WriteLine("<TD width=200><SPAN class=line>" & col1 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("<TD width=150><SPAN class=line>" & col2 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("<TD width=150><SPAN class=line>" & col3 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("<TD><SPAN class=line>" & col4 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("</TR>")
  End Sub

  ''' <summary>
  ''' Label and value row for the error table, with spacer cells before the label and between the
  ''' two columns.
  ''' </summary>
  Private Sub WriteSummaryErrRow(Optional ByRef col1 As String = "&nbsp", Optional ByRef col2 As String = "&nbsp")
    GGlobal.SummaryFile.WriteLine("<TR>")
    GGlobal.SummaryFile.WriteLine("<TD width=10>&nbsp&nbsp</TD>")
    GGlobal.SummaryFile.WriteLine("<TD width=200 valign=top><SPAN class=line>" & col1 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("<TD width=10>&nbsp&nbsp</TD>")
    GGlobal.SummaryFile.WriteLine("<TD><SPAN class=line>" & col2 & "</SPAN></TD>")
    GGlobal.SummaryFile.WriteLine("</TR>")

  End Sub

  ''' <summary>
  ''' Writes the current error as a table: message first, then info, more details (which hold
  ''' MakeErrInfo's location), class, method, number and system text, each only when set. Line
  ''' breaks in the system text become &lt;BR&gt;.
  ''' </summary>
  Private Sub WriteSummaryError()
    Dim Error_Details As GBString
    Error_Details = New GBString

    GGlobal.SummaryFile.WriteLine("<TABLE border=0 width=100% cellspacing=0 cellpadding=0 bgcolor=#ececec>")
    WriteSummaryErrRow("<Font color=red>" & GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMError, True) & "</Font>", "<b>" & GGIMPI.Error.message.Message & "</Font></b>")
    If GGIMPI.Error.Info <> "" Then
      WriteSummaryErrRow( GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMCode, True) , GGIMPI.Error.Info)
    End If
    If GGIMPI.Error.MoreDetails <> "" Then
      WriteSummaryErrRow(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMErrMoreDetails, True) , GGIMPI.Error.MoreDetails)
    End If
    If GGIMPI.Error.Class <> "" Then
      WriteSummaryErrRow(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMClass, True) , GGIMPI.Error.Class)
    End If
    If GGIMPI.Error.Method <> "" Then
      WriteSummaryErrRow(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMMethod, True) , GGIMPI.Error.Method )
    End If
    If GGIMPI.Error.ErrNumber <> 0 Then
      WriteSummaryErrRow("N°" , GGIMPI.Error.ErrNumber )
   End If

    if GGIMPI.Error.System <> "" then
      Error_Details.Value = GGIMPI.Error.System
      Error_Details.Replace( vbCrLf , "<BR>")
      WriteSummaryErrRow(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMDescription, True), Error_Details.Value)
    end if
    GGlobal.SummaryFile.WriteLine("</TABLE>")

  End Sub

  ''' <summary>
  ''' For anything but a delete, the worker first cleans and validates O. Under line atomicity every
  ''' write completes its own transaction and counters are saved straight after. Insert treats a
  ''' duplicate as success: the object is reported with no operation and ObjNotUpdated is set.
  ''' InsertUpdate turns a duplicate into an update. Any other failure fails the record.
  ''' </summary>
  Private Function MakeDataOperation(ByRef Worker As GWTInterface,ByRef DataOperation As GDeclaration.EDataOperation, ByRef O As Object) As Boolean
    Dim fRet As Boolean
    Dim completeTransaction As Boolean

    fRet = True
    ' Info is cleared so that IsObjDuplicated only sees what this record's write left there.
    GBasicGBGlobal_definst.GB.Error.Info = ""

    completeTransaction = (Batch.Atomicity = GDeclaration.EAtomicity.EALine)

    If DataOperation <> GDeclaration.EDataOperation.EDODelete Then
      If fRet Then fRet = Worker.CleanObject(O)
      If fRet Then fRet = Worker.IsObjectValid(O)
    End If

    If fRet Then

      Select Case DataOperation
        Case GDeclaration.EDataOperation.EDODelete
          fRet = MakeDeleteOperation(Worker, O, completeTransaction)

        Case GDeclaration.EDataOperation.EDOUpdate
          fRet = MakeUpdateOperation(Worker, O, completeTransaction)

        Case GDeclaration.EDataOperation.EDOInsert
          fRet = MakeInsertOperation(Worker, O, completeTransaction)
          If Not fRet Then
            If IsObjDuplicated() Then
              WriteDataReportObject(GDeclaration.EDataOperationType.EDOTNone)
              ObjNotUpdated = true
              fRet = True
            End If
          End If
        Case GDeclaration.EDataOperation.EDOInsertUpdate
          fRet = MakeInsertOperation(Worker, O, completeTransaction)
          If Not fRet Then
            If IsObjDuplicated() Then
              fRet = MakeUpdateOperation(Worker, O, completeTransaction)
            End If
          End If
      End Select
    End If

    If fRet And Batch.Atomicity = GDeclaration.EAtomicity.EALine And completeTransaction Then
      fRet = SaveCounters()
    End If
    MakeDataOperation = fRet

  End Function

  ''' <summary>
  ''' Only a successful delete is counted and reported.
  ''' </summary>
  Private Function MakeDeleteOperation(ByRef Worker As GWTInterface, ByRef O As Object, ByRef GCommit As Boolean) As Boolean
    Dim fRet As Boolean

    fRet = Worker.Delete(O, GCommit)
    If fRet Then
      nbDelete += 1
      WriteDataReportObject(GDeclaration.EDataOperationType.EDOTDelete)
    End If

    MakeDeleteOperation = fRet

  End Function

  ''' <summary>
  ''' On success, counters and code caches advance before the record is counted and reported, so the
  ''' next record gets the next numbers.
  ''' </summary>
  Private Function MakeInsertOperation(ByRef Worker As GWTInterface, ByRef O As Object, ByRef GCommit As Boolean) As Boolean
    Dim fRet As Boolean

    fRet = Worker.AddNew(O, GCommit)
    If fRet Then
      IncreaseCounters()
      nbInsert += 1
      WriteDataReportObject(GDeclaration.EDataOperationType.EDOTInsert)
    End If

    MakeInsertOperation = fRet

  End Function

  ''' <summary>
  ''' Updates only an object the worker finds. A record with no match is skipped and counts as
  ''' success, with no count and no report. After FindObject the record's field values are put into
  ''' O again before Update.
  ''' </summary>
  Private Function MakeUpdateOperation(ByRef Worker As GWTInterface, ByRef O As Object, ByRef GCommit As Boolean) As Boolean
    Dim fRet As Boolean
    fRet = True

    If Worker.FindObject(O) Then
      fRet = InitAllValues(Worker, O)
      If fRet Then
        fRet = Worker.Update(O, GCommit)
        If fRet Then
          nbUpdate += 1
          WriteDataReportObject(GDeclaration.EDataOperationType.EDOTUpdate)
        End If
      End If
    End If

    MakeUpdateOperation = fRet

  End Function

  ''' <summary>
  ''' A write is taken as a duplicate when the last error number is 3 or its Info is
  ''' "ObjDuplicated".
  ''' </summary>
  Private Function IsObjDuplicated() As Boolean
    Return ( GBasicGBGlobal_definst.GB.Error.ErrNumber = 3 Or GBasicGBGlobal_definst.GB.Error.Info = "ObjDuplicated" )

  End Function

  ''' <summary>
  ''' Writes one Object node with the operation code and label, then the nodes of every database
  ''' field marked Reported, using the field values as they stand after the write.
  ''' </summary>
  Private Sub WriteDataReportObject(ByRef DataOperationType As GDeclaration.EDataOperationType )
    Dim Field As GColImp

    GGlobal.DataReportFile.WriteLine("<Object>")
    GGlobal.DataReportFile.WriteLine("<DataOperationType Code=""" & CStr(CInt(DataOperationType)) & """ Label=""" & GGlobal.MMsg.GetDataOperationTypeLabel( CType(DataOperationType , GDeclaration.EDataOperation) , True) & """>")
    GGlobal.DataReportFile.WriteLine("</DataOperationType>")
    For Each Field In Line.ColImpList
      If Field.RefInfo.IsDBRefInfo() And Field.Reported.Value Then
        Field.WriteStartDataReportNode()
        Field.WriteEndDataReportNode()
      End If
    Next Field
    GGlobal.DataReportFile.WriteLine("</Object>")

  End Sub

  ''' <summary>
  ''' Runs, in list order, the tasks whose start type matches, and stops at the first failure.
  ''' </summary>
  Public Function RunAllTasks(ByRef Import As GImport, ByRef StartType As GDeclaration.ETaskStartType) As Boolean
    Dim fRet As Boolean
    Dim CurTaskImp As GTaskImp

    fRet = True
    For  Each CurTaskImp In Import.TaskImpList
      If CurTaskImp.StartType = StartType Then
        fRet = CurTaskImp.RunTask(Import)
        If Not fRet Then
          Exit For
        End If
      End If
    Next CurTaskImp

    RunAllTasks = fRet

  End Function


  ''' <summary>
  ''' The first request for a cash desk seeds the cache with the last database code plus one; later
  ''' requests reuse the cached number, which only IncreaseCounters advances. The result is the cash
  ''' desk code followed by the number padded to 7 digits: desk "CD" and last code 41 give
  ''' "CD0000042". Two calls with no insert in between return the same code.
  ''' </summary>
  Public Function GetNewClientCode(CashDeskCode As GBString, ByRef NewCode As String) As Boolean
    Dim LastClientCode As Integer
    Dim fRet As Boolean
    Dim aClientCode As GBString

    fRet = True

    fRet = True
    aClientCode = ClientCodeList.FindItem(CashDeskCode.Value)
    If aClientCode Is Nothing Then
      fRet = GGCLientGGCGlobal_definst.GGC.FindLastClientCodeInDB(CashDeskCode, LastClientCode)
      If fRet Then
        aClientCode = New GBString(CStr(LastClientCode + 1))
        ClientCodeList.Add(aClientCode, CashDeskCode.Value, Nothing, Nothing)
        Import.Trace( GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMBuildingClientCode, True) & ": " & CashDeskCode.Value & VB6.Format(aClientCode.Value , New String("0"c , 7)) )
      End If
    End If

    If fRet Then
      NewCode = CashDeskCode.Value & VB6.Format(aClientCode.Value , New String("0"c , 7))
    End If

    GetNewClientCode = fRet

  End Function


  ''' <summary>
  ''' Same scheme as GetNewClientCode with its own cache, but padded to 12 digits: desk "CD" and
  ''' last code 5 give "CD000000000006".
  ''' </summary>
  Public Function GetNewOrderCode(CashDeskCode As GBString, ByRef NewCode As String) As Boolean
    Dim LastOrderCode As long
    Dim fRet As Boolean
    Dim aOrderCode As GBString

    fRet = True

    fRet = True
    aOrderCode = OrderCodeList.FindItem(CashDeskCode.Value)
    If aOrderCode Is Nothing Then
      fRet = GGCLientGGCGlobal_definst.GGC.FindLastOrderCodeInDB(CashDeskCode , LastOrderCode)
      If fRet Then
        aOrderCode = New GBString(CStr(LastOrderCode + 1))
        OrderCodeList.Add(aOrderCode, CashDeskCode.Value, Nothing, Nothing)
        Import.Trace( GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMBuildingOrderCode, True) & ": " & CashDeskCode.Value & VB6.Format(aOrderCode.Value , New String("0"c , 12)) )
      End If
    End If

    If fRet Then
      NewCode = CashDeskCode.Value & VB6.Format(aOrderCode.Value , New String("0"c , 12))
    End If

    GetNewOrderCode = fRet

  End Function

  ''' <summary>
  ''' Same scheme and 12-digit padding as GetNewOrderCode, using a separate cache and database
  ''' lookup.
  ''' </summary>
  Public Function GetNewPaymentOrderCode(CashDeskCode As GBString, ByRef NewCode As String) As Boolean
    Dim LastPaymentOrderCode As Long
    Dim fRet As Boolean
    Dim aOrderCode As GBString

    fRet = True

    fRet = True
    aOrderCode = PaymentOrderList.FindItem(CashDeskCode.Value)
    If aOrderCode Is Nothing Then
      fRet = GGCLientGGCGlobal_definst.GGC.FindLastPaymentOrderCodeInDB(CashDeskCode, LastPaymentOrderCode)
      If fRet Then
        aOrderCode = New GBString(CStr(LastPaymentOrderCode + 1))
        PaymentOrderList.Add(aOrderCode, CashDeskCode.Value, Nothing, Nothing)
        Import.Trace( GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMBuildingPaymentOrderCode, True) & ": " & CashDeskCode.Value & VB6.Format(aOrderCode.Value , New String("0"c , 12)) )
      End If
    End If

    If fRet Then
      NewCode = CashDeskCode.Value & VB6.Format(aOrderCode.Value , New String("0"c , 12))
    End If

    GetNewPaymentOrderCode = fRet

  End Function

  ''' <summary>
  ''' Same scheme and 7-digit padding as GetNewClientCode, using the family cache and lookup.
  ''' </summary>
  Public Function GetNewFamilyCode(CashDeskCode As GBString, ByRef NewCode As String) As Boolean
    Dim LastFamilyCode As Integer
    Dim fRet As Boolean
    Dim aFamilyCode As GBString

    fRet = True

    fRet = True
    aFamilyCode = FamilyCodeList.FindItem(CashDeskCode.Value)
    If aFamilyCode Is Nothing Then
      fRet = GGCLientGGCGlobal_definst.GGC.FindLastFamilyCodeInDB(CashDeskCode, LastFamilyCode)
      If fRet Then
        aFamilyCode = New GBString(CStr(LastFamilyCode + 1))
        FamilyCodeList.Add(aFamilyCode, CashDeskCode.Value, Nothing, Nothing)
        Import.Trace( GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMBuildingFamilyCode, True) & ": " & CashDeskCode.Value & VB6.Format(aFamilyCode.Value , New String("0"c , 7)) )
      End If
    End If

    If fRet Then
      NewCode = CashDeskCode.Value & VB6.Format(aFamilyCode.Value , New String("0"c , 7))
    End If

    GetNewFamilyCode = fRet

  End Function

  ''' <summary>
  ''' Forwards to the form only when one exists, so it can be called when no working form has been
  ''' created.
  ''' </summary>
  Public Sub DisplayStatus(s As String)
    If frmWrk IsNot Nothing Then frmWrk.DisplayStatus(s)
  End Sub

  ''' <summary>
  ''' Forwards the text to the form only when one exists.
  ''' </summary>
  Public Sub WriteLine(s As String)
    If frmWrk IsNot Nothing Then frmWrk.WriteLine(s)
  End Sub

End Module
