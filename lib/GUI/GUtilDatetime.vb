''' <summary>The shared date and time helpers of the screens; frmWorking imports the name and uses none of them.</summary>
Public Class GUtilDatetime
End Class
