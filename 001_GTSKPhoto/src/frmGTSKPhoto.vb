''' <summary>
''' The program's window: it stays minimized and out of the task bar while the tray icon does the work.
''' </summary>
Friend Class frmGTSKPhoto
   Inherits System.Windows.Forms.Form

   Public Sub New()
      Text = GGPLApplication_definst.GetApplicationName(GPLApplication.ApplicationEnum.GTSKPhoto)
      Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.GTSKPhoto)
      ShowInTaskbar = False
      WindowState = System.Windows.Forms.FormWindowState.Minimized
   End Sub
End Class
