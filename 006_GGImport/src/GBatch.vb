''' <summary>
''' Holds the settings of one import batch and hands its storage, execution and lookups to module
''' routines (MBatch, RunBatch, MImport), passing itself as the subject. Strings and flags sit in
''' GBString and GBBoolean wrappers, while Atomicity and ArchiveContent are enum values kept in Byte
''' fields. Clone copies only the inner values, so the copy owns separate wrappers. Report output
''' comes in pairs: WriteDataReportNode opens a Batch element, nested nodes are written next, and
''' WriteEndDataReportNode closes it.
''' </summary>
Friend Class GBatch

    'Local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarCode As New GBasic.GBString 'local copy
    Private mvarLabel As New GBasic.GBString 'local copy
    Private mvarArchivePath As New GBasic.GBString 'local copy
    ''' <summary>
    ''' Holds EFileType values combined as bit flags, which IsFileArchived tests; the property
    ''' converts the enum to this Byte, so stored values must lie in 0-255.
    ''' </summary>
    Private mvarArchiveContent As Byte 'local copy
    ''' <summary>
    ''' Also a Byte behind an enum property, so the same 0-255 range applies; the constructor starts
    ''' it at 1.
    ''' </summary>
    Private mvarAtomicity As Byte 'local copy
    Private mvarSimulation As New GBasic.GBBoolean 'local copy
    Private mvarAllowAutomatic As New GBasic.GBBoolean 'local copy
    Private mvarComment As New GBasic.GBString 'local copy
    Private mvarCultureName As New GBasic.GBString 'local copy

    ''' <summary>
    ''' The new batch already has its own wrappers from its field initializers, and only their inner
    ''' values are written, so changing a string on the copy does not touch this batch.
    ''' </summary>
    Public Function Clone() As GBatch
        Dim NewObj As GBatch

        NewObj = New GBatch

        With NewObj
            .CompanyCode.Value = CompanyCode.Value
            
            .Code.Value = Code.Value
            .Label.Value = Label.Value
            .ArchivePath.Value = ArchivePath.Value
            .ArchiveContent = ArchiveContent
            .Atomicity = Atomicity
            .Simulation.Value = Simulation.Value
            .AllowAutomatic.Value = AllowAutomatic.Value
            .Comment.Value = Comment.Value
            .CultureName.Value = CultureName.Value
        End With

        Clone = NewObj


    End Function

    Public Property Comment() As GBasic.GBString


        Get
            Comment = mvarComment

        End Get

        Set(ByVal Value As GBasic.GBString)


            ' Replaces the held wrapper with the one passed, so this batch and the caller then
            ' hold the same object; Code and Label instead copy only the Value.
            mvarComment = Value


        End Set

    End Property


    Public Property AllowAutomatic() As GBasic.GBBoolean


        Get
            AllowAutomatic = mvarAllowAutomatic

        End Get

        Set(ByVal Value As GBasic.GBBoolean)


            mvarAllowAutomatic = Value


        End Set

    End Property


    Public Property Simulation() As GBasic.GBBoolean


        Get
            Simulation = mvarSimulation

        End Get

        Set(ByVal Value As GBasic.GBBoolean)


            mvarSimulation = Value


        End Set

    End Property


    Public Property Atomicity() As GDeclaration.EAtomicity


        Get
            Atomicity = mvarAtomicity

        End Get

        Set(ByVal Value As GDeclaration.EAtomicity)


            mvarAtomicity = Value


        End Set

    End Property


    Public Property ArchiveContent() As GDeclaration.EFileType


        Get
            ArchiveContent = mvarArchiveContent

        End Get

        Set(ByVal Value As GDeclaration.EFileType)


            mvarArchiveContent = Value


        End Set

    End Property


    Public Property CompanyCode() As GBasic.GBString


        Get
            CompanyCode = mvarCompanyCode

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarCompanyCode = Value


        End Set

    End Property


    Public Property Code() As GBasic.GBString


        Get
            Code = mvarCode

        End Get

        Set(ByVal Value As GBasic.GBString)


            ' Keeps this batch's own wrapper and copies just the passed Value into it.
            mvarCode.Value = Value.Value


        End Set

    End Property


    Public Property Label() As GBasic.GBString


        Get
            Label = mvarLabel

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarLabel.Value = Value.Value


        End Set

    End Property


    Public Property ArchivePath() As GBasic.GBString


        Get
            ArchivePath = mvarArchivePath

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarArchivePath = Value


        End Set

    End Property


    Public Property CultureName() As GBasic.GBString


        Get
            CultureName = mvarCultureName

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarCultureName = Value


        End Set

    End Property

    Private Sub Class_Initialize_Renamed()
        ' Only Atomicity gets a start value; ArchiveContent stays 0, so IsFileArchived returns
        ' False for any nonzero FileType until it is set.
        mvarAtomicity = 1
    End Sub

    Public Sub New()

        Class_Initialize_Renamed()

    End Sub


    Public Function Run() As Boolean
        ' Passes this batch to RunBatch and returns its result unchanged.
        Run = RunBatch(Me)
    End Function


    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        ' GCommit goes by reference, so the module routine may change the caller's variable;
        ' Update and Delete follow the same pattern.
        AddNew = MBatch.AddNew(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = MBatch.Update(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = MBatch.Delete(Me, GCommit)
    End Function

    Public Sub Trace(ByRef s As String)

        ' Each line is prefixed with the localized batch object name and the batch code: with code
        ' B01 and message started, the text ends in B01 - started.
        TraceFile.TraceLine(MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONBatch, True) & " " & mvarCode.Value & " - " & s)

    End Sub

    Public Sub TraceError(Optional ByRef LineNumber As Integer = 0)

        ' Uses the same prefix as Trace; LineNumber defaults to 0 and is handed to
        ' MMsg.GetBuiltErrMessage, which builds the message text.
        TraceFile.TraceError(MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONBatch, True) & " " & mvarCode.Value & " - " & MMsg.GetBuiltErrMessage(LineNumber))

    End Sub

    Public Function Find(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString) As Boolean

        ' The search keys come from the arguments, not from this batch's own fields; this instance
        ' is passed to MBatch.Find along with them.
        Find = MBatch.Find(CompanyCode, Code, Me)

    End Function


    Public Function FindFirstImport(ByRef Import As GImport) As Boolean
        FindFirstImport = MImport.FindFirstImportFromBatch(Me, Import)

    End Function

    Public Function FindNextImport(ByRef Import As GImport) As Boolean
        ' Unlike FindFirstImport, no batch is passed here, only the Import object the caller
        ' holds.
        FindNextImport = MImport.FindNextImportFromBatch(Import)

    End Function


    Public Function IsFileArchived(ByRef FileType As GDeclaration.EFileType) As Boolean

        ' Every requested bit must be set: with ArchiveContent 5 (binary 101), FileType 4 gives 5
        ' And 4 = 4, so True; FileType 6 gives 5 And 6 = 4, not 6, so False; FileType 0 always
        ' gives True.
        IsFileArchived = (mvarArchiveContent And FileType) = FileType

    End Function

    Public Sub WriteDataReportNode()

        ' SecurityElement.Escape turns characters such as & and quotes into XML entities, so a
        ' label A&B is written as A&amp;B inside the attribute.
        DataReportFile.WriteLine("<Batch Code=" & """" & System.Security.SecurityElement.Escape(Code.Value) & """" & " Label=" & """" & System.Security.SecurityElement.Escape(Label.Value) & """" & ">")

        DataReportFile.WriteLine("<Description>")

        DataReportFile.WriteLine("<Atomicity>" & MMsg.GetAtomicityLabel(Atomicity) & "</Atomicity>")

        DataReportFile.WriteLine("<Simulation>" & Simulation.Value & "</Simulation>")

        DataReportFile.WriteLine("<Comment>" & System.Security.SecurityElement.Escape(Comment.Value) & "</Comment>")

        ' The Batch element is left open here; WriteEndDataReportNode must follow once nested
        ' nodes are written.
        DataReportFile.WriteLine("</Description>")


    End Sub

    Public Sub WriteEndDataReportNode()
        DataReportFile.WriteLine("</Batch>")

    End Sub


    Public Sub Show()

        ' ShowDialog blocks until the form closes, and the form is disposed right after.
        Dim fBatch As New frmBatch

        fBatch.Init(Me)
        fBatch.ShowDialog()
        fBatch.Dispose()

    End Sub

    Public Sub Show(ByVal frmMain As System.Windows.Forms.Form)


        Dim lTop As Integer
        lTop = frmMain.Top
        ' Moves the main form far above the visible screen while the modal dialog is open, then
        ' puts back the saved Top once Show returns.
        frmMain.Top = -500000
        Me.Show()
        frmMain.Top = lTop


    End Sub

End Class
