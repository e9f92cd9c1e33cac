Namespace GDTAPersist
    ''' <summary>An RF data carrier (keycard).</summary>
    Public Class DataCarrierDescriptor
        Inherits AbstractIdentification

        Public ReadOnly Property ChipId As String
        Public ReadOnly Property SerialNumber As String
        Public ReadOnly Property LuhnNumber As String

        ''' <summary>
        ''' All three values are fixed here, since the properties have no setters, so a different
        ''' carrier needs a new descriptor.
        ''' </summary>
        Public Sub New(chipId As String, serialNumber As String, luhnNumber As String)
            Me.ChipId = chipId
            Me.SerialNumber = serialNumber
            Me.LuhnNumber = luhnNumber
        End Sub
    End Class
End Namespace
