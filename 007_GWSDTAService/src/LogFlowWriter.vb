' Process-wide writer behind flow tracing: it stores payload text under
' LogPath\flow\service\request and removes request folders older than the configured number of
' days. The single instance is built from the settings passed to the first GetInstance call; later
' calls return it and ignore their settings.
Imports System.IO

Public Class LogFlowWriter

    Private Shared _instance As LogFlowWriter

    Friend Shared Function GetInstance(settings As ApplicationSettings) As LogFlowWriter
        If _instance Is Nothing Then
            _instance = New LogFlowWriter(settings)
        End If
        Return _instance
    End Function

    Private _Active As Boolean = False

    Private ReadOnly _folderPath As String
    Private ReadOnly _flowFolderPath As String
    Private ReadOnly _archives As Integer

    Private Sub New(settings As ApplicationSettings)
        _Active = settings.LogFlow
        _folderPath = settings.LogPath
        _flowFolderPath = Path.Combine(_folderPath, "flow")
        _archives = settings.LogArchives
    End Sub

    Public ReadOnly Property Active As Boolean
        Get
            Return _Active
        End Get
    End Property

    Public Sub WriteFlow(service As String, directoryName As String, fileName As String, msg As String)
        If Me.Active Then
            Try
                Dim folder As String = Path.Combine(_flowFolderPath, service, directoryName)
                If (Not Directory.Exists(folder)) Then Directory.CreateDirectory(folder)
                ' Appends rather than overwrites, so repeated writes to one file name accumulate;
                ' any exception in this block is swallowed and never reaches the caller.
                Using streamWriter As StreamWriter = File.AppendText(Path.Combine(folder, fileName))
                    streamWriter.WriteLine(msg)
                    streamWriter.Flush()
                    streamWriter.Close()
                End Using
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Function CleanDirectories() As Integer
        Dim total As Integer = 0
        ' Cleaning runs only with flow logging on, a positive day count and an existing flow
        ' folder; otherwise it returns 0.
        If Me.Active AndAlso _archives > 0 AndAlso Directory.Exists(_flowFolderPath) Then
            Dim map As New Dictionary(Of String, String)()
            For Each e As String In [Enum].GetNames(GetType(GDta.GDeclaration.EContractorService))
                ' Service folder names are enum names. Only folders with such names are cleaned.
                map.Add(e, e)
            Next

            Dim serviceFolders As String() = Directory.GetDirectories(_flowFolderPath)
            For index As Integer = 0 To serviceFolders.Length - 1
                Dim serviceFolder As String = serviceFolders(index)
                Dim name As String = New DirectoryInfo(serviceFolder).Name
                If map.ContainsKey(name) Then
                    For Each requestFolder As String In Directory.GetDirectories(serviceFolder)
                        Dim creationTime As Date = New DirectoryInfo(requestFolder).CreationTime
                        ' Expiry counts from midnight of the creation date: with 3 days, a folder
                        ' created on the 10th at 23:00 becomes due on the 13th and is deleted by
                        ' any run that day or later.
                        Dim d As Date = New Date(creationTime.Year, creationTime.Month, creationTime.Day).AddDays(CDbl(_archives))
                        If d <= Today Then
                            Try
                                Directory.Delete(requestFolder, True)
                                ' Only folders actually deleted are counted; a failed deletion is
                                ' skipped and the folder is considered again on the next run.
                                total += 1
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End If
            Next

        End If
        Return total
    End Function

End Class
