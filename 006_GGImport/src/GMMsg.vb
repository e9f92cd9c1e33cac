Option Strict Off
Option Explicit On

''' <summary>
''' Wraps FindMessage with a fixed domain number per kind of label; the enum value is the code
''' within that domain. CleanMsg defaults to True except in GetGlobalMessage.
''' </summary>
Friend Class GMMsg


	Public Function GetGlobalErrMessage(ByVal Code As GDeclaration.EErrGlobal, Optional ByVal CleanMsg As Boolean = True) As String
		
		GetGlobalErrMessage = GetMessage(EGGIMPDomain.EGGIMPDGlobalErr, Code, CleanMsg)
		
	End Function
	
	Public Function GetSaleOperationTypeLabel(ByVal SaleOperationType As GSale.GDeclaration.EOperation, Optional ByVal CleanMsg As Boolean = True) As String
		'Finalities  : Returns the label for the different operation types
		'Parameters  : - Operation : operation to convert
		'Return      : Returns a label (60 characters maximum)
		
		GetSaleOperationTypeLabel = GetMessage(EGGIMPDomain.EGGIMPDSaleOperationType, SaleOperationType, CleanMsg)
		
	End Function
	
	Public Function GetColImpProperty(ByVal Property_Renamed As GDeclaration.EColImpProperty, Optional ByVal CleanMsg As Boolean = True) As String
		'Finalities  : Returns the label of the ColImp Properties
		'Parameters  : - Property as GDEclaration.EColImpProperty
		'Return      : Label
		
		GetColImpProperty = GetMessage(EGGIMPDomain.EGGIMPColImpProperty, Property_Renamed, CleanMsg)
		
	End Function
	
	Public Function GetTaskImpProperty(ByVal Property_Renamed As GDeclaration.ETaskImpProperty, Optional ByVal CleanMsg As Boolean = True) As String
		'Finalities  : Returns the label of the TaskImp Properties
		'Parameters  : - Property as GDEclaration.ETaskImpProperty
		'Return      : Label
		
		GetTaskImpProperty = GetMessage(EGGIMPDomain.EGGIMPDTaskImpProperty, Property_Renamed, CleanMsg)
		
	End Function
	
	Public Function GetRefInfoLabel(ByVal RefInfoCode As GDeclaration.ERefInfoCode, Optional ByVal CleanMsg As Boolean = True) As String
		
		GetRefInfoLabel = GetMessage(EGGIMPDomain.EGGIMPDRefInfo, RefInfoCode, CleanMsg)
		
	End Function
	
	Public Function GetBuilderItemProperty(ByVal Property_Renamed As GDeclaration.EBuilderItemProperty, Optional ByVal CleanMsg As Boolean = True) As String
		
		GetBuilderItemProperty = GetMessage(EGGIMPDomain.EGGIMPDBuilderItemProperty, Property_Renamed, CleanMsg)
		
	End Function
	
	Public Function GetTraceLabel(ByVal TraceMsg As GDeclaration.ETraceMessage, Optional ByVal CleanMsg As Boolean = True) As String
		
		GetTraceLabel = GetMessage(EGGIMPDomain.EGGIMPDTrace, TraceMsg, CleanMsg)
		
	End Function
	
	Public Function GetDataOperationTypeLabel(ByVal DataOperation As GDeclaration.EDataOperation, Optional ByVal CleanMsg As Boolean = True) As String
		
		GetDataOperationTypeLabel = GetMessage(EGGIMPDomain.EGGIMPDDataOperationType, DataOperation, CleanMsg)
		
	End Function
	
	''' <summary>
	''' Any value other than batch, import or line gives an empty string.
	''' </summary>
	Public Function GetAtomicityLabel(ByVal Atomicity As GDeclaration.EAtomicity) As String
		'Finalities  : Returns the Atomicity label
		'Parameters  : Atomicity
		'Return      : Label (32 characters)
		
		Select Case Atomicity
			Case GDeclaration.EAtomicity.EABatch
				GetAtomicityLabel = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONBatch)
			Case GDeclaration.EAtomicity.EAImport
				GetAtomicityLabel = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONImport)
			Case GDeclaration.EAtomicity.EALine
				GetAtomicityLabel = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONLine)
			Case Else
				GetAtomicityLabel = ""
		End Select
		
	End Function
	
	Public Function GetSingleObjectName(ByVal ObjectName As GDeclaration.EObjectName, Optional ByVal CleanMsg As Boolean = True) As String
		
		'Finalities  : Return a label with a maximum of 32 characters
		'              (in singular) for an ObjectName
		'Parameters  : - ObjectName : EObjectName
		'              - CleanMsg   : True if message should be cleaned (1 space max)
		'                             (default value)
		'                             False if untouched
		'Return      : Label (EObjectName)
		Dim Data As String
		
		' Same lookup as GetMessage but with a different domain from GetPluralObjectName; both
		' take the EObjectName code.
		Data = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDSingleObjectNames, CShort(ObjectName))
		If CleanMsg Then Data = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(Data)
		GetSingleObjectName = Data
		
	End Function
	
	Public Function GetPluralObjectName(ByVal ObjectName As GDeclaration.EObjectName, Optional ByVal CleanMsg As Boolean = True) As String
		
		'Finalities  : Return a label with a maximum of 32 characters
		'              (in plural) for an ObjectName
		'Parameters  : - ObjectName : EObjectName
		'              - CleanMsg   : True if message should be cleaned (1 space max)
		'                             (default value)
		'                             False if untouched
		'Return      : Label (EObjectName)
		Dim Data As String
		
		Data = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDPluralObjectNames, CShort(ObjectName))
		If CleanMsg Then Data = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(Data)
		GetPluralObjectName = Data
		
	End Function
	
	Public Function GetDataOperationLabel(ByVal DataOperation As GDeclaration.EDataOperation, Optional ByVal CleanMsg As Boolean = True) As String
		'Finalities  : Returns the label of the Data Manipulation Operations
		'Parameters  : - Operation as EDataOperation
		'Return      : Label
		
		'Update the Message file first!
		GetDataOperationLabel = GetMessage(EGGIMPDomain.EGGIMPDDataOperation, DataOperation, CleanMsg)
		
	End Function
	
	''' <summary>
	''' Domain selects the message group and Code the message within it; CleanMsg runs the text
	''' through GetCleanMessage.
	''' </summary>
	Private Function GetMessage(ByVal domain As Short, ByRef Code As Short, ByVal CleanMsg As Boolean) As String
		
		'Internal function used to reduce the number of code lines
		'Return value has to be passed by the caller
		
		Dim Result As String
		
		Result = GGlobal.MMessage.FindMessage(domain, Code)
		If CleanMsg Then Result = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(Result)
		GetMessage = Result
		
	End Function
	
	Public Function GetObjectFormTitle(ByVal ObjectName As GDeclaration.EObjectName, ByVal ObjectCode As String) As String
		'Finalities  : Returns the title for an object
		'Parameters  : - ObjectName : EObjectName
		'              - ObjectCode : Code
		'Return      : Title
		
		GetObjectFormTitle = GGlobal.MMsg.GetSingleObjectName(ObjectName) & " - " & IIf(ObjectCode = "", GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMNew), ObjectCode)
		
	End Function
	
	Public Function GetListTitle(ByVal ObjectName As GDeclaration.EObjectName) As String
		'Finalities  : Returns the title for a List
		'Parameters  : - ObjectName : EObjectName
		'Return      : Title
		
		GetListTitle = GGlobal.MMsg.GetPluralObjectName(ObjectName) & " - " & GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMList)
		
	End Function
	
	''' <summary>
	''' CleanMsg defaults to False here, unlike the other getters; callers wanting the cleaned text
	''' pass True, as PrintReport does for EGMComment.
	''' </summary>
	Public Function GetGlobalMessage(ByVal Code As GDeclaration.EGlobalMessage, Optional ByVal CleanMsg As Boolean = False) As String
		'Returns a transaction message
		
		GetGlobalMessage = GetMessage(EGGIMPDomain.EGGIMPDGlobalMessage, Code, CleanMsg)
		
	End Function
	
	Public Function GetBuiltErrMessage(ByVal LineNumber As Integer) As String
		'Finalities  : Return a buit text from Error object
		'Return      : Err Description
		
		Dim Result As String
		
		If GGlobal.GGIMPI.Error.Level = GBasic.GDeclaration.EErrorLevel.EEError Then
			Result = GetTraceLabel(GDeclaration.ETraceMessage.ETMError)
		Else
			Result = GetTraceLabel(GDeclaration.ETraceMessage.ETMWarning)
		End If
		
		If LineNumber <> 0 Then
			Result = Result & " " & GetGlobalMessage(GDeclaration.EGlobalMessage.EGMFileLine) & " " & CStr(LineNumber)
		End If
		
		' Uses the last error recorded in GGIMPI.Error, such as the one Find records when a line
		' is missing.
		Result = Result & " : " & GGlobal.GGIMPI.Error.message.Message
		
		If GGlobal.GGIMPI.Error.Info <> "" Then
			Result = Result & ", [" & GGlobal.GGIMPI.Error.Info & "]"
		End If
		
		GetBuiltErrMessage = Result
		
	End Function
End Class
