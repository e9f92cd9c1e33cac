' Data object for one line definition: its company, code, label and import type, together with its
' list of import columns. Persistence goes through MLine and column loading through MColImp.
' NeedsExtractFromFile decides from those columns whether the line still has data fields to take
' from the file. Clone deep-copies the columns, and Show opens the edit form modally.
Option Strict Off
Option Explicit On

Friend Class GLine

    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarTypeImp As GDeclaration.EImportType
    ''' <summary>
    ''' Filled by GetAllColImp and copied column by column by Clone.
    ''' </summary>
    Public ColImpList As New GCollectionGColImp


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Values are copied into the clone's own GBString objects, so the two lines do not share
    ''' strings. When ColImpList is Nothing, the clone keeps its own empty list.
    ''' </summary>
    Public Function Clone() As GLine
        Dim ColImp As GColImp
        Dim Line As New GLine

        With Line
            .CompanyCode.Value = CompanyCode.Value
            .Code.Value = Code.Value
            .Label.Value = Label.Value
            .TypeImp = TypeImp
            If Not ColImpList Is Nothing Then
                Line.ColImpList = New GCollectionGColImp
                For Each ColImp In ColImpList
                    Line.ColImpList.Add(ColImp.Clone, Nothing, Nothing, Nothing)
                Next ColImp
            End If
        End With

        Clone = Line

    End Function

    Public Property CompanyCode As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(value As GBasic.GBString)
            ' CompanyCode stores the caller's object, whereas Code and Label copy only the value.
            ' A Nothing value for Code or Label throws.
            mvarCompanyCode = value
        End Set
    End Property


    Public Property Code As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(value As GBasic.GBString)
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


    Public Property TypeImp As GDeclaration.EImportType
        Get
            TypeImp = mvarTypeImp
        End Get
        Set(value As GDeclaration.EImportType)
            mvarTypeImp = value
        End Set
    End Property

    Public Function Find(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString) As Boolean
        Find = MLine.Find(CompanyCode, Code, Me)
    End Function

    Public Sub Trace(ByRef s As String)
        ' Three leading spaces indent lines under their imports in the trace output.
        TraceFile.TraceLine("   " & MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONLine, True) & " " & mvarCode.Value & " - " & s)
    End Sub

    Public Sub TraceError(Optional ByRef LineNumber As Integer = 0)
        ' Goes through TraceFile.TraceError, so only the first fatal error is written.
        TraceFile.TraceError("   " & MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONLine, True) & " " & mvarCode.Value & " - " & MMsg.GetBuiltErrMessage(LineNumber))
    End Sub

    Public Sub Show()
        Dim frm As New frmLine

        frm.Init(Me)
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Public Sub Show(ByVal frmMain As Form)
        Dim l As Integer

        l = frmMain.Top
        ' Keeps the main form off-screen while the modal line form is open.
        frmMain.Top = -500000
        Show()
        frmMain.Top = l
    End Sub

    Public Function GetAllColImp() As Boolean
        GetAllColImp = MColImp.GetAllColImpFromLine(Me)
    End Function

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = MLine.AddNew(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = MLine.Update(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = MLine.Delete(Me, GCommit)
    End Function

    ''' <summary>
    ''' Returns True when the list is empty, or when at least one column is visible and is neither a
    ''' separator nor a neutral field. A list holding only a visible separator and a hidden column
    ''' returns False.
    ''' </summary>
    Public Function NeedsExtractFromFile() As Boolean
        Dim MustDeComponent As Boolean
        Dim ColImp As GColImp
        Dim ColImpCount As Short
        Dim i As Short

        MustDeComponent = (ColImpList.Count = 0)
        If Not MustDeComponent Then
            ' on verifie que meme sans elements cachés il reste au moins 1 colonne d'import dans Ligne :
            With ColImpList
                ColImpCount = ColImpList.Count
                ' The collection is indexed from 1. The loop stops at the first column that
                ' qualifies.
                For i = 1 To ColImpCount
                    ColImp = ColImpList(i)
                    ' And does not short-circuit, so all three conditions are evaluated for every
                    ' column.
                    If ColImp.Visible.Value And _
                       ColImp.RefInfo_Code <> GGImport.GDeclaration.ERefInfoCode.ERISeparator And _
                       ColImp.RefInfo_Code <> GGImport.GDeclaration.ERefInfoCode.ERINeutralField Then
                        MustDeComponent = True
                        Exit For
                    End If
                Next
            End With
        End If

        NeedsExtractFromFile = MustDeComponent

    End Function
End Class
