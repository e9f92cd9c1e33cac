' Appends lines to dta.log in the configured folder as a process-wide singleton, serialising
' writes with one lock. Before each write it renames a file created on an earlier day to a dated
' archive and trims old archives. Every file error is swallowed, so logging never throws to its
' callers.
Imports System.IO
Imports GDta

''' <summary>
''' Gestion du fichier d'ecriture des traces
''' </summary>
Public Class LogWriter

    Public Const DefaultLogLevel As LogLevel = LogLevel.Info

    Private Shared _instance As LogWriter
    Private _Filters As IEnumerable(Of LogFilter)
    Private ReadOnly _minLevel As Integer
    Private ReadOnly _folderPath As String
    Private ReadOnly _filePath As String
    Private ReadOnly _archives As Integer
    Private ReadOnly _lock As New Object


    ''' <summary>
    ''' The first caller's settings fix the instance, and settings passed on later calls are
    ''' ignored.
    ''' </summary>
    Friend Shared Function GetInstance(settings As ApplicationSettings) As LogWriter

        If _instance Is Nothing Then
            _instance = New LogWriter(settings)
        End If
        Return _instance

    End Function

    Private Sub New(settings As ApplicationSettings)

        _Filters = settings.Filters
        ' Capped at Info, so a configured Warning or Error threshold still lets Info messages
        ' through.
        _minLevel = Math.Min(LogLevel.Info, settings.LogLevel)
        _folderPath = settings.LogPath
        _filePath = Path.Combine(_folderPath, "dta.log")
        _archives = settings.LogArchives

    End Sub

    Public Function IsValidLevel(level As LogLevel) As Boolean

        Return level >= _minLevel

    End Function

    Public ReadOnly Property Filters As IEnumerable(Of LogFilter)
        Get
            Return _Filters
        End Get
    End Property

    Public Sub WriteLine(msg As String)
        SyncLock _lock
            Try

                ' One timestamp serves both the rollover check and the creation time of a new
                ' file.
                Dim date0 = Now
                Directory.CreateDirectory(_folderPath)

                MakeArchi(date0.Date)

                Dim found = File.Exists(_filePath)
                Dim writer = File.AppendText(_filePath)

                writer.WriteLine(msg)
                writer.Flush()
                writer.Close()
                ' A new file is stamped with the current time because MakeArchi compares the
                ' creation date to decide when to roll over.
                If Not found Then
                    File.SetCreationTime(_filePath, date0)
                End If

            Catch ex As Exception ' sink
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Any non-zero _archives enables renaming: a file whose creation date is before today is moved
    ''' to dta.log.yyyy-MM-dd, named after that creation date.
    ''' </summary>
    Private Sub MakeArchi(today As Date)
        If _archives Then
            If File.Exists(_filePath) Then
                Dim archiDate = File.GetCreationTime(_filePath).Date
                If archiDate < today Then
                    ' Renommage de l'ancien fichier
                    Try
                        File.Move(_filePath, GetArchiveFilePath(archiDate))
                    Catch ex As Exception ' sink
                    End Try
                End If
            End If
        End If
        If _archives > -1 Then
            ' Because the suffix is zero-padded year-month-day, sorting by name also sorts the
            ' archives by date, oldest first.
            Dim fileList = Directory.GetFiles(_folderPath, "dta.log.2*", SearchOption.TopDirectoryOnly)
            If fileList.Length > _archives Then
                ' Suppression des anciens fichiers
                System.Array.Sort(fileList)
                ' Deletes only the oldest surplus. With _archives = 3 and 5 archives, indices 0
                ' and 1 go and the 3 newest stay. A value of -1 skips trimming.
                For i = 0 To fileList.Length - _archives - 1
                    Try
                        File.Delete(fileList(i))
                    Catch ex As Exception ' sink
                    End Try
                Next
            End If
        End If
    End Sub

    Private Function GetArchiveFilePath(d As Date) As String
        Return $"{_filePath}.{d.Year}-{d.Month:00}-{d.Day:00}"
    End Function

End Class
