' Exception for failed persistence. Besides the standard constructors, it can be built from a
' GBasic GError, whose text is folded into a multi-line message.
Imports System.Text
Imports GBasic

Public Class PersistenceException
    Inherits Exception

    Sub New()
    End Sub

    Sub New(message As String)
        MyBase.New(message)
    End Sub

    Sub New(message As String, inner As Exception)

        MyBase.New(message, inner)

    End Sub

    Sub New(ByVal err As GBasic.GError)

        MyBase.New(GetErrorMessage(err))

    End Sub

    ''' <summary>
    ''' The result starts with "Persistence failed", followed by the error's message and its System
    ''' text, each on its own line when present. A Nothing err gives only the first line.
    ''' </summary>
    Private Shared Function GetErrorMessage(err As GError) As String

        Dim buffer = New StringBuilder()

        buffer.AppendLine("Persistence failed")

        If err?.message?.Message IsNot Nothing AndAlso Not String.IsNullOrEmpty(err.message.Message) Then
            buffer.AppendLine(err.message.Message)
        End If

        If err IsNot Nothing AndAlso Not String.IsNullOrEmpty(err.System) Then
            buffer.AppendLine(err.System)
        End If

        Return buffer.ToString()

    End Function

End Class
