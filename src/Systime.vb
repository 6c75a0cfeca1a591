<System.Runtime.InteropServices.ComVisible(False)> _
Public Module Systime
    Public Function GetTime() As Integer
        Return Environment.TickCount
    End Function

    Public Function ElapsedTime(ByVal PreviousTime As Integer) As Integer
        Return Environment.TickCount - PreviousTime 'number of milliseconds that have elapsed since the system last started, up through about 24.9 days in a form of a 32-bit signed integer.
    End Function

    Public Sub Pause(ByVal Wait As Integer)
        ' Waits on the UI thread still let the window take clicks and the boards' replies.
        Application.DoEvents()
        Threading.Thread.Sleep(Wait)
    End Sub

    Public Function DiffTime(ByVal StartTime As Integer, ByVal EndTime As Integer) As Integer
        ' An end before the start, as after a TickCount wrap, gives -1; otherwise 1000 to 1250
        ' gives 250.
        If EndTime < StartTime Then Return -1 'Error

        Return (EndTime - StartTime)
    End Function
End Module
