''' <summary>
''' Reads an import source file line by line. Init records the path and checks with GBasicFile that
''' the file is accessible. If it is not, Init sets a fatal error level holding the path and returns
''' False. On success it opens a StreamReader, and ReadLine, EndOfFile and CloseFic all work on that
''' reader. Callers must get True from Init before reading and should call CloseFic when done.
''' </summary>
Friend Class GFileImp

    Private mvarPath As String
    Private fic As System.IO.StreamReader

    Public Function Init(ByRef path As String) As Boolean
        On Error GoTo ERR_
        Dim fso As New GBasic.GBasicFile

        mvarPath = path
        fso.Path = path

        With fso
            Init = .IsAccessible()
            If Not Init Then
                GGIMPI.Error.Level = GBasic.GDeclaration.EErrorLevel.ERLFatal
                GGIMPI.Error.Info = path
            End If
        End With

        ' The True argument lets the reader pick the encoding from a byte order mark. Without one,
        ' it falls back to its default encoding.
        If Init Then fic = New System.IO.StreamReader(path, True)
        Exit Function

ERR_:
        With GGIMPI.Error
            .InitWithString("Initialisation de l'objet échoué", GBasic.GDeclaration.EErrorLevel.ERLFatal, Me.GetType.Name, "Init", mvarPath, Err.Description, Err.Number, "")
            Init = False
        End With
    End Function

    Public Function ReadLine(ByRef s As String) As Boolean
        On Error GoTo ERR_

        ' Any exception goes to ERR_, which fills GGIMPI.Error as fatal and returns False. Past
        ' the end of the stream, s becomes Nothing and the function still returns True, so check
        ' EndOfFile first.
        s = fic.ReadLine

        Return True

ERR_:
        With GGIMPI.Error
            .InitWithString("Lecture du fichier échoué", GBasic.GDeclaration.EErrorLevel.ERLFatal, Me.GetType.Name, "ReadLine", mvarPath, Err.Description, Err.Number, "")
            ReadLine = False
        End With
    End Function

    Public Function EndOfFile() As Boolean
        EndOfFile = fic.EndOfStream
    End Function

    Public Sub CloseFic()
        ' Safe to call when Init failed and no reader was opened. Errors while closing are
        ' swallowed.
        If Not fic Is Nothing Then
            Try
                fic.Close()
            Catch
            End Try
        End If
    End Sub

    Public ReadOnly Property path As String
        Get
            path = mvarPath
        End Get
    End Property
End Class
