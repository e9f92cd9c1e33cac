''' <summary>
''' Describes one kind of reference information: its code, data type, flag, length, whether it can
''' be translated, and its label. Values are filled in by the constructor, or by Find, which asks
''' GGlobal.MRefInfo to load them into this instance. Choose lets the user pick from a list in a
''' modal dialog. IsDBRefInfo, IsBuildable and IsAskable classify the code against fixed sets of
''' enum values.
''' </summary>
Friend Class GRefInfo
    
    ' Attributes Table
    Public Code As Short
    Public DataType As Byte
    Public Flag As Integer
    Public Length As Byte
    Public Translatable As Boolean
    Public Label As String
    
    Public Sub New()
        MyBase.New()
    End Sub
    
    ''' <summary>
    ''' The enum arguments are narrowed into the Short and Byte fields, so a value outside a field's
    ''' range makes the assignment fail. Flag arrives as Short and is widened to Integer.
    ''' </summary>
    Public Sub New(ByVal Code As GDeclaration.ERefInfoCode, ByVal DataType As GDeclaration.EDataType, ByVal Flag As Short, ByVal DataLength As Byte, ByVal Translatable As Boolean, ByVal Label As String)
        
        Me.Code = Code
        Me.DataType = DataType
        Me.Flag = Flag
        Me.Length = DataLength
        Me.Translatable = Translatable
        Me.Label = Label
        
    End Sub
    
    ''' <summary>
    ''' Every field is a value type or a string, so the copy can be changed without affecting the
    ''' original.
    ''' </summary>
    Public Function Clone() As GRefInfo
        Dim Other As GRefInfo
        Other = New GRefInfo
        
        Other.Code = Code
        Other.DataType = DataType
        Other.Flag = Flag
        Other.Length = Length
        Other.Translatable = Translatable
        Other.Label = Label
        Clone = Other
    End Function
    Public Function Find(ByRef Code As GDeclaration.ERefInfoCode) As Boolean
        
        Find = GGlobal.MRefInfo.Find(Code, Me)
    End Function
    
    ''' <summary>
    ''' The modal list form gets this instance and the list, and it is disposed as soon as it
    ''' closes.
    ''' </summary>
    Public Sub Choose(ByRef List As GCollectionGRefInfo)
        Dim Form As New frmRefInfoList
        
        Form.Init(Me, List)
        Form.ShowDialog()
        Form.Dispose()
    End Sub
    
    
    ' Return True if the database uses that RefInfo
    '------------------------------------
    Public Function IsDBRefInfo() As Boolean
        
        ' Only the import and export conversion codes are excluded; every other code counts as a
        ' database one.
        Select Case Code
            
            Case GDeclaration.ERefInfoCode.ERICodeImp, GDeclaration.ERefInfoCode.ERICodeExp 'Conversion Table, import or export object
                
                IsDBRefInfo = False
            Case Else
                IsDBRefInfo = True
                
        End Select
        
    End Function
    ''' <summary>
    ''' Uses exactly the same classification as IsDBRefInfo.
    ''' </summary>
    Public Function IsBuildable() As Boolean
        IsBuildable = IsDBRefInfo
    End Function
    ''' <summary>
    ''' True only for the ASCII, currency and season codes.
    ''' </summary>
    Public Function IsAskable() As Boolean
        IsAskable = (Code = GDeclaration.ERefInfoCode.ERICodeAscii Or Code = GDeclaration.ERefInfoCode.ERICodeCurrency Or Code = GDeclaration.ERefInfoCode.ERICodeSeason)
    End Function
End Class
