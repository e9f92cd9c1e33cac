''' <summary>
''' A coder setting's allowed range and default value.
''' </summary>
Public Class CoderSetting
    Public ReadOnly DefaultValue As Integer
    Public ReadOnly MinValue As Integer
    Public ReadOnly MaxValue As Integer

    Public Sub New(ByVal defaultValue As Integer, ByVal minValue As Integer, ByVal maxValue As Integer)
        Me.DefaultValue = defaultValue
        Me.MinValue = minValue
        Me.MaxValue = maxValue
    End Sub
End Class
