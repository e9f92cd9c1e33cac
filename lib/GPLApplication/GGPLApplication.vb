''' <summary>The applications of the platform.</summary>
Public Enum ApplicationEnum
   GTSKPhoto
   EImport
End Enum

''' <summary>The platform's application services: the running application's name and icon.</summary>
Public Class GGPLApplication
   ''' <summary>Ready once GBasic has its paths.</summary>
   Public Function Init() As Boolean
      Return GBGlobal.GB.GPath <> ""
   End Function

   Public Function GetApplicationName(ByVal Application As ApplicationEnum) As String
      Return Application.ToString()
   End Function

   Public Function GetApplicationIcon(ByVal Application As ApplicationEnum) As System.Drawing.Icon
      Return GUI.GGUI.LoadIconFromAssembly("Application.ico", GetType(GGPLApplication).Assembly)
   End Function
End Class
