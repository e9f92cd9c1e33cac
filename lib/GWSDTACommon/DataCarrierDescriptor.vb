''' <summary>
''' A data carrier identified by its chip id, serial number and Luhn number.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class DataCarrierDescriptor
    Inherits Identification

    Public Property ChipId As String
    Public Property SerialNumber As String
    Public Property LuhnNumber As String

    ''' <summary>
    ''' Joins the three parts with hyphens: chip "A1", serial "77" and Luhn "3" give "A1-77-3". An
    ''' unset part leaves an empty place between the hyphens.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"{ChipId}-{SerialNumber}-{LuhnNumber}"
    End Function
End Class
