''' <summary>
''' Reports the database version and the interface version as two strings.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class Version
    Public Property DatabaseVersion As String
    Public Property InterfaceVersion As String

    ''' <summary>
    ''' The parameterless constructor XmlSerializer needs; it leaves both versions as Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(databaseVersion As String, interfaceVersion As String)
        Me.DatabaseVersion = databaseVersion
        Me.InterfaceVersion = interfaceVersion
    End Sub
End Class
