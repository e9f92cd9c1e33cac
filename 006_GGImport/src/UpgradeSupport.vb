' Holds one shared instance of each library's global object, created when the module is first
' used. The rest of the importer reaches those libraries through these fields.
Option Strict Off
Option Explicit On

Module UpgradeSupport
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal()
    Friend GDataGDGlobal_definst As New GData.GDGlobal()
    Friend GUIIxnorelGUIGlobal_definst As New GUIIxnorel.GUIGlobal()
    Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal()
    Friend GGCLientGGCGlobal_definst As New GGCLient.GGCGlobal()
    Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal()
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal()
    Friend GGPLApplication_definst As New GPLApplication.GGPLApplication()

    Friend Class Modules
        ''' <summary>The form's icon, or the import tool's when the form has none.</summary>
        Public Shared Function GeskiConvertIcon(ByVal Icon As System.Drawing.Icon) As System.Drawing.Icon
            ' If evaluates its second operand only when Icon is Nothing, so the application icon
            ' is looked up only for forms without one.
            Return If(Icon, GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.EImport))
        End Function
    End Class
End Module
