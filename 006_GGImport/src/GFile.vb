''' <summary>
''' Holds the path given to Init and sends lines to GGlobal.WriteLine for it, doing nothing while no
''' path is set.
''' </summary>
Class GFile

	Private mvarPath As String

	Public Sub Init(ByRef Path As String)
		mvarPath = Path
	End Sub

	Public Sub WriteLine(ByRef s As String)
		If mvarPath <> "" Then
			GGlobal.WriteLine(mvarPath, s)
		End If
	End Sub

	Public ReadOnly Property Path() As String
		Get
			Path = mvarPath
		End Get
	End Property

End Class
