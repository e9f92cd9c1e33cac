' Data object for one import definition: its company, code and label, the line it uses, and the
' source file path. It also holds either a line-number range or start and end section tags, the
' data operation, a comment, and its task list. Persistence goes through the MImport and MTaskImp
' managers, tracing through TraceFile, and the XML report through DataReportFile. Clone gives an
' independent deep copy, apart from the display order and counters.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Friend Class GImport

    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarLine_Code As New GBasic.GBString
    Private mvarFilePath As New GBasic.GBString
    ''' <summary>
    ''' Defaults to 1. A value of 0 means the section tags, not the line range, define the part of
    ''' the file to read, as WriteDataReportNode shows.
    ''' </summary>
    Private mvarFirstLineNumber As Short
    Private mvarLastLineNumber As Short
    Private mvarStartSectionTag As New GBasic.GBString
    Private mvarEndSectionTag As New GBasic.GBString
    Private mvarDataOperation As Byte
    Private mvarComment As New GBasic.GBString
    Private mvarFilePathType As Byte
    ''' <summary>
    ''' Filled by GetAllTaskImp and saved by SaveAllTask.
    ''' </summary>
    Public TaskImpList As New GCollectionGTaskImp
    'NumOrder pr l'affichage en ordre d'impression
    Public NumOrder As Short
    'Compteurs pour le rapport de génération
    Public nbInsert As Integer
    Public nbUpdate As Integer
    Public nbDelete As Integer

    ''' <summary>
    ''' Copies string values into the clone's own GBString objects, so editing the clone leaves this
    ''' import unchanged. Each task is cloned as well. When TaskImpList is Nothing, the clone keeps
    ''' its own empty list.
    ''' </summary>
    Public Function Clone() As GImport
        Dim TaskImp As GTaskImp
        Dim Import As New GImport

        With Import
            .CompanyCode.Value = CompanyCode.Value
            .Code.Value = Code.Value
            .Label.Value = Label.Value
            .Line_Code.Value = Line_Code.Value
            .FilePath.Value = FilePath.Value
            .FirstLineNumber = FirstLineNumber
            .lastLineNumber = lastLineNumber
            .StartSectionTag.Value = StartSectionTag.Value
            .EndSectionTag.Value = EndSectionTag.Value
            .DataOperation = DataOperation
            .Comment.Value = Comment.Value
            .FilePathType = FilePathType

            If Not TaskImpList Is Nothing Then
                Import.TaskImpList = New GCollectionGTaskImp
                For Each TaskImp In TaskImpList
                    Import.TaskImpList.Add(TaskImp.Clone, Nothing, Nothing, Nothing)
                Next TaskImp
            End If
        End With

        Clone = Import

    End Function

    Public Property Comment() As GBasic.GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarComment = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Byte, so an enum value outside 0 to 255 throws an overflow on set.
    ''' </summary>
    Public Property DataOperation As GDeclaration.EDataOperation
        Get
            DataOperation = CType(mvarDataOperation, GDeclaration.EDataOperation)
        End Get
        Set(value As GDeclaration.EDataOperation)
            mvarDataOperation = CType(value, Byte)
        End Set
    End Property

    Public Property FirstLineNumber As Short
        Get
            FirstLineNumber = mvarFirstLineNumber
        End Get
        Set(value As Short)
            mvarFirstLineNumber = value
        End Set
    End Property

    Public Property lastLineNumber As Short
        Get
            lastLineNumber = mvarLastLineNumber
        End Get
        Set(value As Short)
            mvarLastLineNumber = value
        End Set
    End Property

    Public Property StartSectionTag As GBasic.GBString
        Get
            StartSectionTag = mvarStartSectionTag
        End Get
        Set(value As GBasic.GBString)
            mvarStartSectionTag = value
        End Set
    End Property


    Public Property EndSectionTag As GBasic.GBString
        Get
            EndSectionTag = mvarEndSectionTag
        End Get
        Set(value As GBasic.GBString)
            mvarEndSectionTag = value
        End Set
    End Property


    Public Property FilePath As GBasic.GBString
        Get
            FilePath = mvarFilePath
        End Get
        Set(value As GBasic.GBString)
            ' This setter, like those of FilePath, CompanyCode, Line_Code, Comment and the section
            ' tags, stores the caller's object itself, so later changes to it show here.
            mvarFilePath = value
        End Set
    End Property


    Public Property FilePathType As GDeclaration.EFilePathType
        Get
            FilePathType = CType(mvarFilePathType, GDeclaration.EFilePathType)
        End Get
        Set(value As GDeclaration.EFilePathType)
            mvarFilePathType = CType(value, Byte)
        End Set
    End Property

    Public Property Line_Code As GBasic.GBString
        Get
            Line_Code = mvarLine_Code
        End Get
        Set(value As GBasic.GBString)
            mvarLine_Code = value
        End Set
    End Property


    Public Property CompanyCode As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(value As GBasic.GBString)
            mvarCompanyCode = value
        End Set
    End Property


    Public Property Code As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(value As GBasic.GBString)
            ' Code and Label copy only the value into the existing object, keeping it separate
            ' from the caller's. A Nothing value throws.
            mvarCode.Value = value.Value
        End Set
    End Property


    Public Property Label As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(value As GBasic.GBString)
            mvarLabel.Value = value.Value
        End Set
    End Property

    Public Sub Trace(ByRef s As String)
        ' One leading space sets imports less deep than lines, which GLine indents with three
        ' spaces, for example " Import IMP1 - message".
        TraceFile.TraceLine(" " & MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONImport, True) & " " & mvarCode.Value & " - " & s)
    End Sub

    Public Sub TraceError(Optional ByRef LineNumber As Integer = 0)
        ' Goes through TraceFile.TraceError, so only the first fatal error of the run is written.
        TraceFile.TraceError(" " & MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONImport, True) & " " & mvarCode.Value & " - " & MMsg.GetBuiltErrMessage(LineNumber))
    End Sub

    ''' <summary>
    ''' AddNew, Update and Delete pass this object and the commit flag to MImport.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = MImport.AddNew(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = MImport.Update(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = MImport.Delete(Me, GCommit)
    End Function

    Public Function SaveAllTask(ByRef GCommit As Boolean) As Boolean
        SaveAllTask = MTaskImp.SaveAllTaskFromImport(Me, GCommit)
    End Function

    Public Function Find(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString) As Boolean
        Find = MImport.Find(CompanyCode, Code, Me)
    End Function

    Public Sub WriteDataReportNode()
        Dim s As GBasic.GBString

        s = New GBasic.GBString

        ' SecurityElement.Escape also escapes quotes, which keeps the attribute values valid. The
        ' data operation label is written as it is.
        DataReportFile.WriteLine("<Import Code=""" & System.Security.SecurityElement.Escape(Code.Value) & """ Label=""" & System.Security.SecurityElement.Escape(Label.Value) & """>")
        DataReportFile.WriteLine("<Description>")

        DataReportFile.WriteLine("<DataOperation>" & MMsg.GetDataOperationLabel(DataOperation, True) & "</DataOperation>")
        DataReportFile.WriteLine("<FilePath>" & System.Security.SecurityElement.Escape(FilePath.Value) & "</FilePath>")

        ' Ampersands are replaced first, so later entities are not escaped twice. "<A&B>" becomes
        ' "&lt;A&amp;B&gt;".
        If FirstLineNumber = 0 Then
            s.Value = StartSectionTag.Value
            s.Replace("&", "&amp;")
            s.Replace("<", "&lt;")
            s.Replace(">", "&gt;")
            DataReportFile.WriteLine("<StartSectionTag>" & s.Value & "</StartSectionTag>")
            s.Value = EndSectionTag.Value
            s.Replace("&", "&amp;")
            s.Replace("<", "&lt;")
            s.Replace(">", "&gt;")
            DataReportFile.WriteLine("<EndSectionTag>" & s.Value & "</EndSectionTag>")
        Else
            ' Any nonzero FirstLineNumber writes the line range instead of the tags.
            DataReportFile.WriteLine("<FirstLineNumber>" & CStr(FirstLineNumber) & "</FirstLineNumber>")
            DataReportFile.WriteLine("<LastLineNumber>" & CStr(lastLineNumber) & "</LastLineNumber>")
        End If
        DataReportFile.WriteLine("<Comment>" & System.Security.SecurityElement.Escape(Comment.Value) & "</Comment>")
        ' The Import element stays open so nested content can follow. WriteEndDataReportNode must
        ' close it.
        DataReportFile.WriteLine("</Description>")
    End Sub

    Public Sub WriteEndDataReportNode()
        DataReportFile.WriteLine("</Import>")
    End Sub

    Public Sub Show()
        Dim frm As New frmImport

        frm.Init(Me)
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Public Sub Show(ByVal frmMain As Form)
        Dim l As Integer

        l = frmMain.Top
        ' Moves the main form off-screen while the modal dialog is open, then puts its Top back.
        frmMain.Top = -500000
        Show()
        frmMain.Top = l
    End Sub

    Public Function GetAllTaskImp() As Boolean
        GetAllTaskImp = MTaskImp.GetAllTaskImpFromImport(Me)
    End Function

    Private Sub Class_Initialize_Renamed()

        mvarFirstLineNumber = 1
        mvarDataOperation = GDeclaration.EDataOperation.EDOAdd
        mvarFilePathType = GDeclaration.EFilePathType.ECONAbsoluteFilePath
    End Sub
    ' /**********************************************************/
    ' / Sub Name	: Class_Terminate_Renamed
    '' / Description : Procedure which liberates the object from the memory
    ' / Date		: 2003.04.02
    ' /**********************************************************/
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarLabel = Nothing
        mvarLine_Code = Nothing
        mvarFilePath = Nothing
        mvarComment = Nothing
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
