Public Module GDeclaration

   Public Enum EDBJob
      MANUAL
   End Enum

   ''' <summary>The kind of database behind a DSN; it chooses the form of SQL literals.</summary>
   Public Enum EBaseType
      SQLServer
      PostgreSQL
   End Enum

End Module

Public Enum ErrEnumeration
   gDENoError = 0
   gDESetFound = 1
   gDEDatabase = 2
   gDEFile = 3
End Enum
