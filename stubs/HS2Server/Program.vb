' Stand-in: starts the plain HS2 access-control server stand-in (see HS2Server.vb).
' Usage: HS2Server.exe [port [capacity]]  (default port 47352, the one db/G7.sql gives company 01)
Module Program
  Sub Main(ByVal Args() As String)
    Dim Port As Integer = If(Args.Length > 0, CInt(Args(0)), 47352)
    Dim Server As New HS2Server
    If Args.Length > 1 Then Server.Capacity = CInt(Args(1))
    Server.Start(Port)
    Console.WriteLine("HS2 stand-in listening on http://127.0.0.1:" & Port & "/ (POST /hs2, GET /gate?coding=&utid=&gate=[&exit=1])")
    Threading.Thread.Sleep(Threading.Timeout.Infinite)
  End Sub
End Module
