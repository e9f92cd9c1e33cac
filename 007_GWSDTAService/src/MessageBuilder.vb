' Builds log messages of the form "message (info1, info2)" through chained Append calls, each of
' which returns the same builder. ToString drops blank infos and leaves out the parentheses when
' none remain.
Imports System.Diagnostics

Public Class MessageBuilder

    Private ReadOnly _message As String
    Private ReadOnly _infos As New List(Of String)

    Public Sub New(message As String)
        _message = message
    End Sub

    Public Sub New(message As String, ParamArray infos() As String)
        _message = message
        If infos IsNot Nothing Then _infos.AddRange(infos)
    End Sub

    Public Function Append(info As String, ParamArray infos() As String) As MessageBuilder
        _infos.Add(info)
        If infos IsNot Nothing Then _infos.AddRange(infos)
        Return Me
    End Function

    Public Function AppendElapsed(watch As Stopwatch) As MessageBuilder
        ' Shows only the seconds and hundredths of the elapsed time, so 2.35 seconds gives
        ' "duration=02.35s".
        _infos.Add($"duration={watch.Elapsed:ss\.ff}s")
        Return Me
    End Function

    Public Function AppendFailure() As MessageBuilder
        _infos.Add("failure")
        Return Me
    End Function

    Public Function AppendProcessResult(done As Boolean) As MessageBuilder
        _infos.Add(IIf(done, "done", "failed"))
        Return Me
    End Function

    Public Function AppendSearchResult(obj As Object) As MessageBuilder
        _infos.Add(IIf(obj Is Nothing, "not found", "found"))
        Return Me
    End Function

    Public Function AppendSearchResult(Of T)(items As IEnumerable(Of T)) As MessageBuilder

        ' Count enumerates the sequence up to three times here, so a lazily evaluated query runs
        ' again on each call.
        If items Is Nothing OrElse items.Count = 0 Then
            _infos.Add("no item found")
        ElseIf items.Count = 1 Then
            _infos.Add("1 item found")
        Else
            _infos.Add($"{items.Count} items found")
        End If
        Return Me

    End Function

    Public Function AppendItemCount(count As Integer) As MessageBuilder
        ' Plural only above one: 1 gives "1 item", 0 gives "0 item" and 3 gives "3 items".
        _infos.Add($"{count} item{IIf(count > 1, "s", "")}")
        Return Me
    End Function

    ''' <summary>
    ''' For example, New MessageBuilder("Session closed").AppendFailure() gives "Session closed
    ''' (failure)". With no non-blank infos the result is just "Session closed".
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim infos = String.Empty
        Dim list = _infos.Where(Function(info) Not String.IsNullOrWhiteSpace(info))
        If list.Any() Then infos = $" ({String.Join(", ", list)})"
        Return $"{_message}{infos}"

    End Function

End Class
