''' <summary>
''' Exposes the shared GGGImport through GGIMP. The first construction creates it and clears InitOK;
''' later instances reuse the existing one.
''' </summary>
Public Class GGImportGlobal

    ReadOnly Property GGIMP() As GGGImport
        Get
            GGIMP = GGlobal.GGIMPI
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        If GGlobal.GGIMPI Is Nothing Then
            GGlobal.GGIMPI = New GGGImport
            GGlobal.InitOK = False
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
