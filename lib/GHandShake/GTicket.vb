''' <summary>A data carrier as HS2 knows it (coding and UTID) with its permissions.</summary>
Public Class GTicket
  Public Coding As GGlobal.EACHS2Coding
  Public UTID As String = ""
  Public Blocked As Boolean
  Public Permissions As New List(Of GPermission)

  Private m_PermissionIndex As Integer

  Public Function GetFirstPermission() As GPermission
    m_PermissionIndex = 0
    Return GetNextPermission()
  End Function

  Public Function GetNextPermission() As GPermission
    If m_PermissionIndex >= Permissions.Count Then Return Nothing
    m_PermissionIndex += 1
    Return Permissions(m_PermissionIndex - 1)
  End Function
End Class
