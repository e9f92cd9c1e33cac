' Holds the GB instance that Application and Synchronizer call.
Imports GBasic

Friend Module GlobalModule
    Friend GB As GGBasic = New GBGlobal().GB
End Module
