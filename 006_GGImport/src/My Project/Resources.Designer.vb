Option Strict On
Option Explicit On

Namespace My.Resources
    ''' <summary>The project's images (My Project\Resources\*.png, embedded under their file names).</summary>
    Friend Module Resources
        Private Function Image(ByVal Name As String) As System.Drawing.Bitmap
            Using s As System.IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream(Name & ".png")
                Return New System.Drawing.Bitmap(s)
            End Using
        End Function

        Friend ReadOnly Property ImageClock() As System.Drawing.Bitmap
            Get
                Return Image("ImageClock")
            End Get
        End Property

        Friend ReadOnly Property ImageInfo() As System.Drawing.Bitmap
            Get
                Return Image("ImageInfo")
            End Get
        End Property

        Friend ReadOnly Property ImageError() As System.Drawing.Bitmap
            Get
                Return Image("ImageError")
            End Get
        End Property
    End Module
End Namespace
