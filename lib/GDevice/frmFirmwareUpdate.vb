''' <summary>
''' Shows which firmware file is being loaded while a driver loads it.
''' </summary>
Public Class frmFirmwareUpdate
    Inherits Form

    ''' <summary>
    ''' Shows the file name being loaded; it fills the whole dialog and is centered in it.
    ''' </summary>
    Private lblFile As New Label()

    Public Sub New()
        Text = "Firmware"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Drawing.Size(420, 60)
        lblFile.Dock = DockStyle.Fill
        lblFile.TextAlign = Drawing.ContentAlignment.MiddleCenter
        Controls.Add(lblFile)
    End Sub

    ''' <summary>
    ''' Shows the dialog modelessly with the file name and refreshes it so the label paints before
    ''' the update runs on this thread. Finally closes the dialog even when UpdateFirmware throws,
    ''' and the driver's result is returned.
    ''' </summary>
    Public Shared Function UpdateSingleFirmware(ByVal driver As IFirmwareUpdatable, ByVal firmware As GFirmwareUpdate) As Boolean
        Dim frm As New frmFirmwareUpdate()
        frm.lblFile.Text = firmware.FileName
        frm.Show()
        frm.Refresh()
        Try
            Return driver.UpdateFirmware(firmware)
        Finally
            frm.Close()
        End Try
    End Function
End Class
