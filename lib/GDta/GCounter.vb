''' <summary>A named number that grows (row of Counter).</summary>
Public Class GCounter
    Public CKey As New GBString
    Public CValue As Long

    ''' <summary>
    ''' Fills CKey and CValue from the first matching row and returns True. With no row it returns
    ''' False and leaves both fields as they were.
    ''' </summary>
    Public Function Find(key As GBString, mdb As GMDB) As Boolean
        For Each row In Query(mdb, "SELECT CKey, CValue FROM Counter WHERE CKey=?", key.Value)
            CKey.Value = Text(row, "CKey")
            CValue = Number(row, "CValue")
            Return True
        Next
        Return False
    End Function

    Public Function AddNew(mdb As GMDB, commit As Boolean) As Boolean
        Return Insert(mdb, "Counter", "CKey,CValue", CKey.Value, CValue)
    End Function

    ''' <summary>
    ''' Matches on CKey, so CKey must be set, as Find does.
    ''' </summary>
    Public Function Update(mdb As GMDB, commit As Boolean) As Boolean
        Return Execute(mdb, "UPDATE Counter SET CValue=? WHERE CKey=?", CValue, CKey.Value)
    End Function
End Class
