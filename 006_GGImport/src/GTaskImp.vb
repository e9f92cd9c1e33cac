''' <summary>
''' One task attached to an import, identified by company, import code and NumOrder, with a type, a
''' start type and a text value. The GBString properties return the stored object itself, so callers
''' edit its Value directly, and Clone copies values into fresh objects. RunTask carries the task
''' out. It either runs a shell command, with "%File" replaced by the current file path, and waits
''' for it to finish, or it deletes the current file. Each action is traced on the import, and any
''' runtime error becomes a False result with a recorded error.
''' </summary>
Friend Class GTaskImp
    
    ' Attributes Table
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarImport_Code As New GBasic.GBString
    ''' <summary>
    ''' The enum-typed TaskType and StartType properties are stored in these Byte fields.
    ''' </summary>
    Private mvarTaskType As Byte
    Private mvarStartType As Byte
    Private mvarTaskValue As New GBasic.GBString
    Private mvarNumOrder As Short
    Public Modified As Boolean
    
    ''' <summary>
    ''' Values are copied into the new instance's own GBString objects, so edits to the clone do not
    ''' reach the original; Modified is copied as well.
    ''' </summary>
    Public Function Clone() As GTaskImp
        Dim Other As GTaskImp
        Other = New GTaskImp
        
        Other.CompanyCode.Value = CompanyCode.Value
        Other.Import_Code.Value = Import_Code.Value
        Other.TaskType = TaskType
        Other.StartType = StartType
        Other.TaskValue.Value = TaskValue.Value
        Other.NumOrder = NumOrder
        Other.Modified = Modified
        Clone = Other
    End Function
    Public Property CompanyCode As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            ' The setter replaces the stored object with the caller's GBString, so both then share
            ' it; the getter likewise hands out the stored object.
            mvarCompanyCode = value
        End Set
    End Property
    Public Property Import_Code As GBasic.GBString
        Get
            Import_Code = mvarImport_Code
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarImport_Code = value
        End Set
    End Property
    Public Property TaskType() As GDeclaration.ETaskImpType
        Get
            TaskType = mvarTaskType
        End Get
        Set(ByVal Value As GDeclaration.ETaskImpType)
            mvarTaskType = Value
        End Set
    End Property
    Public Property StartType() As GDeclaration.ETaskStartType
        Get
            StartType = mvarStartType
        End Get
        Set(ByVal Value As GDeclaration.ETaskStartType)
            mvarStartType = Value
        End Set
    End Property
    Public Property TaskValue As GBasic.GBString
        Get
            TaskValue = mvarTaskValue
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarTaskValue = value
        End Set
    End Property
    Public Property NumOrder() As Short
        Get
            NumOrder = mvarNumOrder
        End Get
        Set(ByVal Value As Short)
            mvarNumOrder = Value
        End Set
    End Property
    Private Sub Class_Initialize_Renamed()
        Modified = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarImport_Code = Nothing
    End Sub
    Public Sub Show()
        Dim Form As New frmTaskImp
        
        Form.Init(Me)
        Form.ShowDialog()
        Form.Dispose()
    End Sub
    
    'You need to init all dynamic variable you want to use (import name, file path) that are required
    'before calling this function
    Public Function RunTask(ByRef Import As GImport) As Boolean
        
        On Error GoTo ErrorHandler
        
        Dim cmd As New GBasic.GBString
        Dim File As New GBasic.GBasicFile
        Dim processId As Object
        
        Select Case TaskType
            
            Case GDeclaration.ETaskImpType.ETITShellCmd
                
                If TaskValue.Value <> "" Then
                    
                    cmd.Value = TaskValue.Value
                    'If %File is specified, the file name will be replaced by the new file name
                    Call cmd.Replace("%File", GWGlobal.GetCurrentFilePath, CompareMethod.Text)
                    
                    
                    Import.Trace(GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONTaskImp, True) & ": " & GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMRunningShellCmd, True) & " [" & cmd.Value & "]")
                    ' Shell with Wait False returns the process id straight away;
                    ' WaitForEndOfProcess then blocks, so RunTask returns only after the command
                    ' has ended.
                    processId = Shell(cmd.Value, AppWinStyle.NormalFocus, False)
                    Call UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.WaitForEndOfProcess(processId)
                End If
            Case GDeclaration.ETaskImpType.ETITDeteteFile
                
                File.Path = GWGlobal.GetCurrentFilePath
                If File.Path <> "" Then
                    
                    Import.Trace(GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONTaskImp, True) & ": " & GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMDeletingFile, True) & " [" & File.Path & "]")
                    Call File.Delete()
                    
                End If
        End Select
        
        RunTask = True
        
        Exit Function
ErrorHandler: 
        RunTask = False
        ' The runtime error's description and number are recorded with cmd.Value as context, and
        ' that context is empty for a file-deletion task.
        Call GGlobal.GGIMPI.Error.InitWithString(Err.Description, GBasic.GDeclaration.EErrorLevel.NoError, "GTaskImp", "RunTask", cmd.Value, Err.Description, Err.Number, "")
        Exit Function
        
    End Function
End Class
