#Region "Version Informations as of 17/07/02 16:06:06"
'( Version Component : 7.00.0005                              )
'( Version Framework : 6.01.0004                              )
'( Version GBasic    : 3.01.0004                              )
'-- Options only for: EXE,ActiveX
'-- Options only for: EXE,Service
#End Region

Option Explicit On
''' <summary>
''' Necessite  : NA
''' </summary>
Interface GWTInterface

    ''' <summary>
    ''' Together with GetBaseId, identifies the database the handler writes to.
    ''' </summary>
    Function GetBaseType() As GBasic.GDeclaration.EDBDriverType
    Function GetBaseId() As String

    Function FindObject(ByRef O As Object) As Boolean

    Function GetNewObject() As Object
    Sub InitObject(ByRef O As Object)
    Function CleanObject(ByRef O As Object) As Boolean
    Function IsObjectValid(ByRef O As Object) As Boolean
    Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean

    ''' <summary>
    ''' AddNew, Delete and Update return False on failure after logging the error.
    ''' </summary>
    Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean
    Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean
    Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean

    Function BeginExtract(ByRef Import As GImport) As Boolean
    Function EndExtract() As Boolean
    Function EndRun() As Boolean

    'Par définition les méthodes étant sur des tables spécifique à l'application, le BeginTransaction se fait directement avec le scash
    Function BeginTransaction() As Boolean
    ''' <summary>
    ''' commit is False when the import is cancelled.
    ''' </summary>
    Function EndTransaction(ByRef commit As Boolean) As Boolean

    Function IsAllowed() As Boolean
    ''' <summary>
    ''' Checked before each data operation; operations it rejects are not called.
    ''' </summary>
    Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean

End Interface
