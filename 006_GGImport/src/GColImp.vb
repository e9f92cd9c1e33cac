' One column of an import line: its definition (reference-info code, translation and builder
' codes, default value, visibility and reporting flags, length, order) plus run-time state in
' public fields such as Value, ExtractedValue, TextTruncated and Modified. During a run a missing
' value can be asked of the user with AskValue, mapped with Translate through a cached
' GTranslation, or built by MBuilder.BuildValue. The value is written to the data report between
' WriteStartDataReportNode and WriteEndDataReportNode. Clone copies RefInfo but not the cached
' translation.
Imports Microsoft.VisualBasic.Compatibility

Friend Class GColImp
    'Local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarLine_Code As New GBasic.GBString 'local copy
    ''' <summary>
    ''' Short field read and written through the ERefInfoCode property.
    ''' </summary>
    Private mvarRefInfo_Code As Short 'local copy
    Private mvarTranslation_Code As New GBasic.GBString 'local copy
    Private mvarBuilder_Code As New GBasic.GBString 'local copy
    Private mvarDefaultValue As New GBasic.GBString 'local copy
    Private mvarVisible As New GBasic.GBBoolean 'local copy
    Private mvarAsked As New GBasic.GBBoolean 'local copy
    Private mvarReported As New GBasic.GBBoolean 'local copy
    ''' <summary>
    ''' Declared Short, but Length and NumOrder are exposed as Byte, so their values run 0-255.
    ''' </summary>
    Private mvarLength As Short 'local copy
    Private mvarComment As New GBasic.GBString 'local copy
    Private mvarNumOrder As Short 'local copy



    ''' <summary>
    ''' Must be set before Clone or WriteStartDataReportNode, since both read its members.
    ''' </summary>
    Public RefInfo As GRefInfo

    Public Modified As Boolean
    ''' <summary>
    ''' Current column value; AskValue treats an empty string as missing, and Translate replaces it
    ''' in place.
    ''' </summary>
    Public Value As New GBasic.GBString
    Public ExtractedValue As New GBasic.GBString
    Public TextTruncated As Boolean

    ''' <summary>
    ''' Filled on first use by Translate, reset to Nothing when its lookup fails, and not copied by
    ''' Clone, so a clone looks the translation up again.
    ''' </summary>
    Private Translation As GTranslation

    Public Function Clone() As GColImp
        Dim NewObj As GColImp

        NewObj = New GColImp

        With NewObj
            .CompanyCode.Value = CompanyCode.Value
            .Line_Code.Value = Line_Code.Value
            .RefInfo_Code = RefInfo_Code
            .Translation_Code.Value = Translation_Code.Value
            .Builder_Code.Value = Builder_Code.Value
            .DefaultValue.Value = DefaultValue.Value
            .Visible.Value = Visible.Value
            .Asked.Value = Asked.Value
            .Reported.Value = Reported.Value
            .Length = Length
            .Comment.Value = Comment.Value
            .NumOrder = NumOrder
            .Modified = Modified
            .Value.Value = Value.Value
            .ExtractedValue.Value = ExtractedValue.Value
            .TextTruncated = TextTruncated

            ' RefInfo is cloned rather than shared, so it must not be Nothing here.
            .RefInfo = RefInfo.Clone
        End With

        Clone = NewObj


    End Function

    Public Property CompanyCode() As GBasic.GBString


        Get
            CompanyCode = mvarCompanyCode

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarCompanyCode = Value


        End Set

    End Property


    Public Property Line_Code() As GBasic.GBString


        Get
            Line_Code = mvarLine_Code

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarLine_Code = Value


        End Set

    End Property


    Public Property RefInfo_Code() As GDeclaration.ERefInfoCode


        Get
            RefInfo_Code = mvarRefInfo_Code

        End Get

        Set(ByVal Value As GDeclaration.ERefInfoCode)


            mvarRefInfo_Code = Value


        End Set

    End Property


    Public Property Translation_Code() As GBasic.GBString


        Get
            Translation_Code = mvarTranslation_Code

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarTranslation_Code = Value


        End Set

    End Property


    Public Property Builder_Code() As GBasic.GBString


        Get
            Builder_Code = mvarBuilder_Code

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarBuilder_Code = Value


        End Set

    End Property


    Public Property DefaultValue() As GBasic.GBString


        Get
            DefaultValue = mvarDefaultValue

        End Get

        Set(ByVal Value As GBasic.GBString)


            ' DefaultValue and Visible copy only the Value into this column's own wrapper; the
            ' other wrapper setters keep the passed object.
            mvarDefaultValue.Value = Value.Value


        End Set

    End Property


    Public Property Visible() As GBasic.GBBoolean


        Get
            Visible = mvarVisible

        End Get

        Set(ByVal Value As GBasic.GBBoolean)


            mvarVisible.Value = Value.Value


        End Set

    End Property


    Public Property Asked() As GBasic.GBBoolean


        Get
            Asked = mvarAsked

        End Get

        Set(ByVal Value As GBasic.GBBoolean)


            mvarAsked = Value


        End Set

    End Property


    Public Property Reported() As GBasic.GBBoolean


        Get
            Reported = mvarReported

        End Get

        Set(ByVal Value As GBasic.GBBoolean)


            mvarReported = Value


        End Set

    End Property


    Public Property Length() As Byte


        Get
            Length = mvarLength

        End Get

        Set(ByVal Value As Byte)


            mvarLength = Value


        End Set

    End Property


    Public Property Comment() As GBasic.GBString


        Get
            Comment = mvarComment

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarComment = Value


        End Set

    End Property


    Public Property NumOrder() As Byte


        Get
            NumOrder = mvarNumOrder

        End Get

        Set(ByVal Value As Byte)


            mvarNumOrder = Value


        End Set

    End Property


    Public Sub Trace(ByRef s As String)

        ' Indented five spaces; NumOrder is padded to two digits, so 3 prints as 03 and 12 stays
        ' 12.
        TraceFile.TraceLine("     " & MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONColImp, True) & " " & VB6.Format(mvarNumOrder, "00") & " - " & s)

    End Sub
    Public Sub Show(ByRef TypeImp As GDeclaration.EImportType)


        Dim fColImp As New frmColImp

        fColImp.Init(Me, TypeImp)
        fColImp.ShowDialog()
        fColImp.Dispose()

    End Sub



    Public Function AskValue() As Boolean

        Dim Done As New GBasic.GBBoolean
        Dim Result As Boolean
        Dim fAskValue As New frmAskValue


        Result = True

        ' A column that already holds a value is accepted without asking.
        If Value.Value = "" Then

            ' Automatic is read from outside this class; when it is True no dialog is shown, so an
            ' empty value becomes an error.
            Result = Not Automatic

            If Result = False Then
                ''Not allowed in automatic mode.

                GBInit(GGIMPI, MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrNotAllowedInAutomatic), GDeclaration.EErrorLevel.ELError, "GColImp", "AskValue")
            End If

            If Result = True Then
                ' The dialog receives this column and the Done wrapper; when Done comes back True
                ' the run is treated as cancelled and False is returned.
                fAskValue.Init(Me, Done)
                fAskValue.ShowDialog()
                fAskValue.Dispose()
                If Done.Value Then
                    ''Cancelled by user.

                    GBInit(GGIMPI, MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrCanceledByUser), GDeclaration.EErrorLevel.ELError, "GColImp", "AskValue")
                    Result = False
                End If
            End If
        End If


        AskValue = Result

    End Function


    Public Function Translate() As Boolean

        Dim SMsg As String
        Dim Result As Boolean


        SMsg = ""
        Result = True

        ' Without a translation code the value stays as is and the result is True.
        If mvarTranslation_Code.Value <> "" Then

            ' A successful lookup runs only once per column, and later calls reuse the loaded translation.
            If Translation Is Nothing Then
                Translation = New GTranslation
                Result = Translation.Find(mvarCompanyCode, mvarTranslation_Code)
                If Not Result Then
                    ' Dropped so the next call tries the lookup again instead of using an object
                    ' whose Find failed.
                    Translation = Nothing
                End If
            End If

            If Result Then
                ' The mapped text comes back in SMsg and Value changes only on success: if SMsg
                ' returns Alpha for A, Value becomes Alpha; otherwise A is kept and False is
                ' returned.
                Result = Translation.Translate(Value.Value, SMsg)


                If Result Then
                    Value.Value = SMsg
                End If
            End If
        End If

        Translate = Result
    End Function

    Public Function BuildValue(ByRef Builder As GBuilder, ByRef Line As GLine) As Boolean
        ' Returns MBuilder.BuildValue's result unchanged, passing this column with the builder and
        ' line.
        BuildValue = MBuilder.BuildValue(Builder, Line, Me)
    End Function

    Public Sub WriteStartDataReportNode()

        ' RefInfo.Code is padded to three digits, so 7 becomes 007, and Value is escaped; the
        ' Field element stays open until WriteEndDataReportNode.
        DataReportFile.WriteLine("<Field Code=" & """" & VB6.Format(RefInfo.Code, "000") & """" & " Label=" & """" & RefInfo.Label & """" & " Value=" & """" & System.Security.SecurityElement.Escape(Value.Value) & """" & ">")

        If TextTruncated Then
            ' A warning child is added only when TextTruncated is set.
            DataReportFile.WriteLine("<Warning>" & MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMTextTruncated, True) & "</Warning>")
        End If

    End Sub

    Public Sub WriteEndDataReportNode()

        DataReportFile.WriteLine("</Field>")

    End Sub

    Private Sub Class_Initialize_Renamed()

        ' A new column starts unmodified, not asked and not reported; Visible keeps its wrapper
        ' default.
        Modified = False
        mvarAsked.Value = False
        mvarReported.Value = False

    End Sub

    Public Sub New()

        Class_Initialize_Renamed()

    End Sub

End Class
