''' <summary>
''' An error about one ticket identification, carrying that identification with the code and
''' message.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class IdentificationError
    Inherits ErrorInformation

    Public Property Identification As Identification

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the code and message from errorInfo, which therefore must not be Nothing.
    ''' </summary>
    Public Sub New(identification As Identification, errorInfo As ErrorInformation)
        MyBase.New(errorInfo.ErrorCode, errorInfo.ErrorMessage)
        Me.Identification = identification
    End Sub
End Class
