' One part of a builder: its type, a constant, counter settings (start value, step, format) and
' partial-range numbers, placed by NumOrder. Parts are updated through MBuilderItem and cloned
' along with their owning GBuilder. FormatValue applies CounterFormat with the VB6 Format function
' from the compatibility library, and IsValidPathBuilderItem decides whether the part may appear
' in a path builder. The constructor starts the counter at 1 with a step of 1 and copies that
' start into NextCounterValue.
Imports Microsoft.VisualBasic.Compatibility

Friend Class GBuilderItem

    'Local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarBuilder_Code As New GBasic.GBString 'local copy
    Private mvarItemType As Byte 'local copy
    Private mvarConstValue As New GBasic.GBString 'local copy
    Private mvarCounterValue As Integer 'local copy
    Private mvarCounterStep As Integer 'local copy
    Private mvarCounterFormat As New GBasic.GBString 'local copy
    Private mvarFirstPartial As Integer 'local copy
    Private mvarLastPartial As Integer 'local copy
    Private mvarNbPartial As Integer 'local copy
    ''' <summary>
    ''' Declared Short, but the NumOrder property reads and writes it as Byte, so values run 0-255.
    ''' </summary>
    Private mvarNumOrder As Short 'local copy

    ''' <summary>
    ''' Plain public fields with no checks; Clone copies both along with the settings.
    ''' </summary>
    Public Modified As Boolean
    Public NextCounterValue As Integer

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = MBuilderItem.Update(Me, GCommit)
    End Function

    ''' <summary>
    ''' Every setting, including Modified and NextCounterValue, is copied into the new item's own
    ''' wrappers rather than shared.
    ''' </summary>
    Public Function Clone() As GBuilderItem
        Dim NewObj As GBuilderItem

        NewObj = New GBuilderItem

        With NewObj
            .CompanyCode.Value = CompanyCode.Value
            .Builder_Code.Value = Builder_Code.Value
            .ItemType = ItemType
            .ConstValue.Value = ConstValue.Value
            .CounterValue = CounterValue
            .CounterStep = CounterStep
            .CounterFormat.Value = CounterFormat.Value
            .FirstPartial = FirstPartial
            .LastPartial = LastPartial
            .NbPartial = NbPartial
            .NumOrder = NumOrder
            .Modified = Modified
            .NextCounterValue = NextCounterValue

        End With

        Clone = NewObj


    End Function

    Public Property CounterFormat() As GBasic.GBString


        Get
            CounterFormat = mvarCounterFormat

        End Get

        Set(ByVal Value As GBasic.GBString)


            ' Keeps the passed wrapper itself; Builder_Code and ConstValue instead copy only the
            ' Value into this item's own wrapper.
            mvarCounterFormat = Value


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

    Public Property CounterStep() As Integer
        Get
            CounterStep = mvarCounterStep
        End Get
        Set(Value As Integer)

            mvarCounterStep = Value

        End Set
    End Property

    Public Property CounterValue() As Integer
        Get
            CounterValue = mvarCounterValue
        End Get
        Set(Value As Integer)


            mvarCounterValue = Value


        End Set
    End Property


    Public Property ItemType() As GDeclaration.EBuilderItemType


        Get
            ItemType = mvarItemType

        End Get

        Set(ByVal Value As GDeclaration.EBuilderItemType)


            mvarItemType = Value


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

    Public Property Builder_Code() As GBasic.GBString


        Get
            Builder_Code = mvarBuilder_Code

        End Get

        Set(ByVal Value As GBasic.GBString)


            mvarBuilder_Code.Value = Value.Value


        End Set

    End Property

    Public Property ConstValue() As GBasic.GBString
        Get
            ConstValue = mvarConstValue
        End Get
        Set(Value As GBasic.GBString)


            mvarConstValue.Value = Value.Value


        End Set
    End Property

    Public Property FirstPartial() As Integer
        Get
            FirstPartial = mvarFirstPartial
        End Get
        Set(Value As Integer)


            mvarFirstPartial = Value


        End Set
    End Property

    Public Property LastPartial() As Integer
        Get
            LastPartial = mvarLastPartial
        End Get
        Set(Value As Integer)


            mvarLastPartial = Value


        End Set
    End Property

    Public Property NbPartial() As Integer
        Get
            NbPartial = mvarNbPartial
        End Get
        Set(Value As Integer)


            mvarNbPartial = Value


        End Set
    End Property


    Public Sub Show()


        Dim fBuilderItem As New frmBuilderItem

        fBuilderItem.Init(Me)
        fBuilderItem.ShowDialog()
        fBuilderItem.Dispose()


    End Sub

    Private Sub Class_Initialize_Renamed()

        mvarCounterStep = 1
        mvarCounterValue = 1
        ' Copied after CounterValue is set, so both begin at 1.
        NextCounterValue = mvarCounterValue

    End Sub

    Public Sub New()

        Class_Initialize_Renamed()

    End Sub


    Public Function FormatValue(ByRef SValue As String, ByRef SResult As String) As Boolean


        ' Any error raised by VB6.Format jumps to L0, where it is recorded and False is returned
        ' with SResult left as it was.
        On Error GoTo L0
        Dim SFormat As String

        SFormat = mvarCounterFormat.Value

        ' With an empty CounterFormat the value passes through unchanged: SValue 7 gives SResult
        ' 7.
        If SFormat <> "" Then
            SResult = VB6.Format(SValue, SFormat)
        Else
            SResult = SValue
        End If

        FormatValue = True
        Exit Function
L0:
        ' The detail names the builder code and the failed call with its arguments and the error
        ' text, e.g. Format(7, 000) followed by the description.
        GBInit(GGIMPI, MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrBuildingFailed), GDeclaration.EErrorLevel.ELError, "GBuilderItem", "FormatValue", Builder_Code.Value, "Format(" & SValue & ", " & SFormat & ")" & vbCrLf & Err.Description, Err.Number)

        FormatValue = False
    End Function

    Public Function IsValidPathBuilderItem() As Boolean

        ' These three item types return False and any other returns True;
        ' GBuilder.IsValidPathBuilder calls this for each part.
        Select Case Me.ItemType
            Case GDeclaration.EBuilderItemType.EBITFieldLinked, GDeclaration.EBuilderItemType.EBITFieldX, GDeclaration.EBuilderItemType.EBITFilePrefix
                IsValidPathBuilderItem = False
            Case Else
                IsValidPathBuilderItem = True
        End Select


    End Function

End Class
