Public Class GDeclaration

    ''' <summary>Where a printer takes its ticket from.</summary>
    Public Enum EPaperSource
        Front
        Stack1
        Stack2
        Stack3
        Stack4
        StackWM
        StackWL
        Stack2A
        Stack3A
        BeCo_LHM
        BeCo_LHT
        BeCoSR
        BeCo_SR
        TaCoHSR
        TaCoSR
        LeporelloA1
        LeporelloB1
        LeporelloAB
        BCM
    End Enum

    Public Enum EPrinterType
        GCoderUnlimited1S
        GCoderUnlimited3S
        GCoderCUBE
    End Enum

    Public Enum ERequestStatus
        Success
        Warning
        [Error]
    End Enum

End Class
