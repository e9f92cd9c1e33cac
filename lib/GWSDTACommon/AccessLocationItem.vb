''' <summary>
''' Name of an access location together with whether its system is online, as exchanged in XML.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractor")>
Public Class AccessLocationItem
    Public Property AccessLocationName As String
    Public Property SystemOnlineFlag As Boolean

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills both properties; the empty constructor is the one XmlSerializer uses when reading.
    ''' </summary>
    Public Sub New(accessLocationName As String, systemOnlineFlag As Boolean)
        Me.AccessLocationName = accessLocationName
        Me.SystemOnlineFlag = systemOnlineFlag
    End Sub
End Class
