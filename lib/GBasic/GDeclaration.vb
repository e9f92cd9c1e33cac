Public Module GDeclaration

   Public Enum EDBJob
      MANUAL
   End Enum

   ''' <summary>The kind of database behind a DSN; it chooses the form of SQL literals.</summary>
   Public Enum EBaseType
      SQLServer
      PostgreSQL
   End Enum


   ''' <summary>The database kinds a caller may name; the first two are those of EBaseType.</summary>
   Public Enum EDBDriverType
      EDBDTSQLServer = EBaseType.SQLServer
      EDBDTPostgreSQL = EBaseType.PostgreSQL
      EDBDTDralavexDB
      EDBDriverGSale
      EDBTSale
   End Enum

   ''' <summary>How grave an error is, from none to fatal.</summary>
   Public Enum EErrorLevel
      NoError = 0
      EELError = 1
      EEError = 2
      EERROR = 2
      EEMajor = 3
      ERLFatal = 4
   End Enum

   Public Const gc_WarningLevel As EErrorLevel = EErrorLevel.EELError
   Public Const gc_ErrError As EErrorLevel = EErrorLevel.EEError

   ''' <summary>Sets the error of an object that has an Error (GError) member.</summary>
   Public Sub GBInit(ByVal Owner As Object, ByVal Text As String, ByVal Level As EErrorLevel, ByVal ClassName As String, ByVal Method As String, Optional ByVal Info As String = "", Optional ByVal MoreDetails As String = "", Optional ByVal ErrNumber As Integer = 0)
      CType(Owner.Error, GError).InitWithString(Text, Level, ClassName, Method, Info, MoreDetails, ErrNumber)
   End Sub
End Module

Public Enum ErrEnumeration
   gDENoError = 0
   gDESetFound = 1
   gDEDatabase = 2
   gDEFile = 3
   ''' <summary>The row to add is already there (same key).</summary>
   gDEDuplicate = 3
End Enum
