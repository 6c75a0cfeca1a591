Imports System.IO
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' Runs the tests' form work on one message-loop thread, as the program runs on its own, and
''' starts the device stand-in on 127.0.0.1 once.
''' </summary>
Public Module UI

    Private m_Host As Form
    Private ReadOnly m_Ready As New ManualResetEvent(False)

    ''' <summary>
    ''' The sample configuration shipped with the program, copied beside the tests.
    ''' </summary>
    Public ReadOnly Property SampleXml As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "IOBoard.xml")
        End Get
    End Property

    Public Sub Run(ByVal action As Action)
        SyncLock m_Ready
            If m_Host Is Nothing Then
                Dim t As New Thread(Sub()
                                        m_Host = New Form
                                        Dim h As IntPtr = m_Host.Handle
                                        m_Ready.Set()
                                        Application.Run()
                                    End Sub)
                t.IsBackground = True
                t.SetApartmentState(ApartmentState.STA)
                t.Start()
                m_Ready.WaitOne()
                If Not DeviceStandIn.Program.Start(SampleXml) Then Throw New InvalidOperationException("stand-in did not start")
            End If
        End SyncLock
        Dim err As Exception = Nothing
        m_Host.Invoke(New MethodInvoker(Sub()
                                            Try
                                                action()
                                            Catch ex As Exception
                                                err = ex
                                            End Try
                                        End Sub))
        If err IsNot Nothing Then ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>
    ''' Pumps the message loop until the condition holds; False after the time-out.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 5000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not condition()
            If sw.ElapsedMilliseconds > ms Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return True
    End Function

    ''' <summary>
    ''' The program's main window, its default instance, as the start makes it. A new start closes
    ''' the window that runs, as File > Exit does, before the next one opens.
    ''' </summary>
    Public Function Main(Optional ByVal newStart As Boolean = False) As FrmMain
        If newStart Then CalvaVan.My.MyProject.Forms.FrmMain.Close()
        Dim frm As FrmMain = CalvaVan.My.MyProject.Forms.FrmMain
        If Not frm.Visible Then frm.Show()
        ' A button on a page that isn't shown ignores PerformClick.
        frm.Tabs.SelectedIndex = 0
        Return frm
    End Function

    ''' <summary>
    ''' The main window with the sample configuration loaded.
    ''' </summary>
    Public Function Loaded() As FrmMain
        Dim frm As FrmMain = Main()
        If frm.Tabs.TabPages.Count = 1 Then
            frm.txtFileName.Text = SampleXml
            frm.btnXMLInit.PerformClick()
        End If
        Return frm
    End Function

    ''' <summary>
    ''' Runs the action and answers each modal window it opens (message boxes, dialogs) with the
    ''' given result; returns the texts those windows showed.
    ''' </summary>
    Public Function Answer(ByVal action As Action, Optional ByVal reply As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String)
        Dim tmr As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If f.Modal Then
                                         texts.Add(f.Text & ": " & String.Join(" ", Descendants(f).Select(Function(c) c.Text)))
                                         f.DialogResult = reply
                                         f.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            action()
        Finally
            tmr.Stop()
            tmr.Dispose()
        End Try
        Return texts
    End Function

    Public Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

End Module
