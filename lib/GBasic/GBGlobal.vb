''' <summary>
''' Holds the one GGBasic instance that every part reaches as GBGlobal.GB (or through a *_definst instance).
''' </summary>
Public Class GBGlobal
   Public Shared GB As New GGBasic
End Class
