''' <summary>
''' Empty user-control class; this file declares no members or behavior for it.
''' </summary>
Public Class UCScheduleDates

End Class
