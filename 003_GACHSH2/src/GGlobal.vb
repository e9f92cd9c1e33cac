''' <summary>
''' The plug-in's globals: the shared instances of the libraries it works through (basic, data,
''' access control and its HS2 part) and its own messages (msg\GACHSH2.msg).
''' </summary>
Module GGlobal
  Public GB As GBasic.GGBasic = GBasic.GBGlobal.GB
  Public GD As GData.GGData = GData.GDGlobal.GD
  Public GGSDC As GSDControl.GGSDControl = GSDControl.GSDGlobal.GGSDC
  Public GGSDHS2 As GSDControl.GGSDHS2 = GSDControl.GSDGlobal.GGSDHS2
  Public MMessage As New GBasic.GMMessage
End Module
