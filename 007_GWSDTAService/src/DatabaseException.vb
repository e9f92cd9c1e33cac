''' <summary>
''' A failure of the DTA database.
''' </summary>
Public Class DatabaseException
    Inherits Exception

End Class
