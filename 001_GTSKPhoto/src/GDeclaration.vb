' Shares a Windows Sleep declaration and enumerations for run states, label choices and UI
' domains, whose members take default values from zero.
Option Explicit On
Option Strict On

Module GDeclaration

    ''' <summary>
    ''' Blocks the calling thread for the given milliseconds through kernel32.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Public Enum eState
        EStateInit
        EStateRun
        EStatePause
        EStateOffSchedule
        EStateErrorDB
    End Enum

    Public Enum ELabel
        EmnuPause
        EmnuQuit
        EPause
        EOff
        EError
    End Enum

    Public Enum EUITSKPHDomain
        EUITDfrmGTSKPh
        EUISD350
        EUIGGlobal
    End Enum

End Module
