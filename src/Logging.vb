Imports System.IO
Imports System.Threading

<System.Runtime.InteropServices.ComVisible(False)>
Module Logging

    ' One lock for the whole run, so every writer enters and exits the same object.
    Private ReadOnly LogSync As New Object
    Private Const dateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private DelegateOutput As UpdateDialogDelegate

    Public Sub InitLoggingDelegate(ByVal inDelegate As UpdateDialogDelegate)
        DelegateOutput = inDelegate
    End Sub
    ''' <summary>
    ''' Later calls still write to the files but show nothing.
    ''' </summary>
    Public Sub CloseLogging()
        'if multithreading we'll want to wait to push output to the screen from a thrd
        DelegateOutput = Nothing
    End Sub

    Public Sub LogEvent(ByVal strEvent As String, Optional ByVal fileOnly As Boolean = False)
        Dim fileLog As FileInfo
        ' The path follows the current directory at each call, so changing it moves where entries
        ' go.
        Dim strLogFile As String = IO.Directory.GetCurrentDirectory & "\IODbg_Event.txt"
        Dim bLockTaken = False
        Try
            ' Waits at most 5000 ms; if the lock is not taken, nothing reaches the file and the
            ' entry only goes to the display.
            Monitor.TryEnter(LogSync, 5000, bLockTaken)
            If bLockTaken Then
                ' The size check runs before the write, so a file can pass 1048576 bytes by one
                ' entry and is only deleted on the next call.
                fileLog = New FileInfo(strLogFile)
                'Delete the log file  If it is More then 1 meg
                If fileLog.Exists AndAlso fileLog.Length > 1048576 Then File.Delete(strLogFile)

                'Log the event
                Using sw As FileStream = New FileStream(strLogFile, FileMode.Append)
                    Using strOut As StreamWriter = New StreamWriter(sw)
                        ' The timestamped text is kept in strEvent because the Finally block
                        ' echoes it to the display.
                        strEvent = Now.ToString(dateFormat) & vbTab & strEvent & vbCrLf
                        strOut.WriteLine(strEvent)
                    End Using
                End Using
            Else
                If Not DelegateOutput Is Nothing Then
                    DelegateOutput.Invoke("Thread locked from logging events: " & strEvent)
                End If
            End If
        Catch ex As Exception
            If Not DelegateOutput Is Nothing Then DelegateOutput.Invoke(ex.Message)
            If fileOnly = False Then
                If Not DelegateOutput Is Nothing Then DelegateOutput.Invoke("Error trying to log events: " & strLogFile)
            End If
        Finally
            If bLockTaken Then
                Monitor.Pulse(LogSync)
                Monitor.Exit(LogSync)

                'trying to get this out of the lock. 
                'it saves the UI from locking up when large log files are getting written
                If fileOnly = False Then
                    ' Echoed after Monitor.Exit so display updates never hold the lock. This only
                    ' runs when the lock was taken, because on timeout the Else branch has already
                    ' shown the entry.
                    If Not DelegateOutput Is Nothing Then DelegateOutput.Invoke(strEvent)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Unlike LogEvent, successful entries are never echoed to the display.
    ''' </summary>
    Public Sub LogError(ByVal strError As String, Optional ByVal fileOnly As Boolean = False)
        Dim fileLog As FileInfo
        Dim strLogFile As String = IO.Directory.GetCurrentDirectory & "\IODbg_Error.txt"
        Dim bLockTaken = False
        Try
            Monitor.TryEnter(LogSync, 5000, bLockTaken)
            If bLockTaken Then
                fileLog = New FileInfo(strLogFile)
                'Delete the log file  If it is More then 1 meg
                If fileLog.Exists AndAlso fileLog.Length > 1048576 Then File.Delete(strLogFile)
                'Log the error
                Using sw As FileStream = New FileStream(strLogFile, FileMode.Append)
                    Using strOut As StreamWriter = New StreamWriter(sw)
                        strOut.WriteLine(Now.ToString(dateFormat) & vbTab & strError)
                    End Using
                End Using
            Else
                If Not DelegateOutput Is Nothing Then DelegateOutput.Invoke("Thread locked from logging errors: " & strError)
            End If
        Catch ex As Exception
            If Not DelegateOutput Is Nothing Then DelegateOutput.Invoke(ex.Message)
            If fileOnly = False Then
                If Not DelegateOutput Is Nothing Then DelegateOutput.Invoke("Error trying to log errors: " & strLogFile)
            End If
        Finally
            If bLockTaken Then
                Monitor.Pulse(LogSync)
                Monitor.Exit(LogSync)
            End If
        End Try
    End Sub


End Module
