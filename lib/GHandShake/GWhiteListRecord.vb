''' <summary>
''' One whitelist record sent to HS2: what to do (insert, consume, cancel, block, unblock) with
''' which permissions of one data carrier (coding and UTID), until when it stays valid, and for
''' blocks the reason, message and period. A block or unblock without permissions is for the whole
''' carrier.
''' </summary>
Public Class GWhiteListRecord
  Public Action As GGlobal.EACHS2Action = GGlobal.EACHS2Action.INSERT
  Public Coding As GGlobal.EACHS2Coding
  Public UTID As String = ""
  Public Expire As New GBasic.GBDate
  Public Permissions As New List(Of GPermission)
  Public BlockingReason As GGlobal.EACHS2BlockingReason
  Public Message As String = ""
  Public DFrom As New GBasic.GBDate
  Public DTo As New GBasic.GBDate

  Public Sub AddPermission(ByVal Permission As GPermission)
    Permissions.Add(Permission)
  End Sub

  Public Sub SetCodingAndUTID(ByVal Coding As GGlobal.EACHS2Coding, ByVal UTID As String)
    Me.Coding = Coding
    Me.UTID = UTID
  End Sub
End Class
