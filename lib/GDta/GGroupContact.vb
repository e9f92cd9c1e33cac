''' <summary>A group of people.</summary>
Public Class GGroupContact
    Inherits GContact

    Public Name As New GBString
    Public Description As New GBString

    ''' <summary>
    ''' Names this kind of contact as a group.
    ''' </summary>
    Protected Overrides ReadOnly Property ContactType As String = "GROUP"

    ''' <summary>
    ''' Holds only the group's own columns; LoadKind reads the same two back, with NULL as empty
    ''' text.
    ''' </summary>
    Protected Overrides Function KindValues() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{"Name", Name.Value}, {"Description", Description.Value}}
    End Function

    Protected Overrides Sub LoadKind(row As GMDBResultSet)
        Name.Value = Text(row, "Name")
        Description.Value = Text(row, "Description")
    End Sub
End Class
