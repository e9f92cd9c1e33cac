' Writes trace messages through GWGlobal.WriteLine and, when a path is set, appends them with a
' timestamp to a file. TraceError writes only the first error raised at fatal level.
Option Strict Off
Option Explicit On

Friend Class GFileTrace

    Private mvarPath As String
    Private FatalErrorTraced As Boolean

    Public Sub Init(ByRef Path As String)
        mvarPath = Path
    End Sub

    Public Sub TraceError(ByRef s As String)
        ' Only the first fatal-level error is written. Later fatal ones are dropped, while errors
        ' at other levels are always written.
        If Not (GGIMPI.Error.Level = GBasic.GDeclaration.EErrorLevel.ERLFatal And FatalErrorTraced) Then
            If GGIMPI.Error.Level = GBasic.GDeclaration.EErrorLevel.ERLFatal Then FatalErrorTraced = True

            TraceLine(s)
        End If
    End Sub

    Public Sub TraceLine(ByRef s As String)
        GWGlobal.WriteLine(s)
        ' An empty path sends output only to GWGlobal.WriteLine, without writing a file.
        If mvarPath <> "" Then GGlobal.WriteLine(mvarPath, Now & " " & s)
    End Sub

    Public ReadOnly Property Path As String
        Get
            Path = mvarPath
        End Get
    End Property
End Class
