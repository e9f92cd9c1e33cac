''' <summary>
''' Settings of each coder family. The values are sent to the device as bytes, so they stay within 0..255.
''' </summary>
Public Class CoderFamily

    Public Class CoderUnlimited
        Public Shared ReadOnly PrintStrobe As New CoderSetting(100, 20, 250)
        Public Shared ReadOnly FastPrintStrobe As New CoderSetting(70, 20, 150)
        Public Shared ReadOnly EraseStrobe As New CoderSetting(120, 20, 250)
        Public Shared ReadOnly FastEraseStrobe As New CoderSetting(60, 20, 150)
        Public Shared ReadOnly Pressure As New CoderSetting(5, 1, 10)
    End Class

End Class
