''' <summary>The task declarations under the name frmTaskImp gives them: GDeclaration's, with the combo domains.</summary>
Friend Class GSaleDeclaration
    Inherits GDeclaration

    Public Enum EDDDomain
        EDDD_TaskImpType = EGGIMPDomain.EGGIMPDTaskImpType
        EDDD_TaskStartType = EGGIMPDomain.EGGIMPDTaskStartType
    End Enum
End Class
