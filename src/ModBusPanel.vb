''' <summary>
''' One Modbus device tab: connects through Cls_ModBus in LoadDev, then TimeIORead shows the 16
''' digital inputs or the eight voltage channels. A failed connect leaves the tab usable.
''' </summary>
Public Class ModBusPanel
    ''' <summary>
    ''' Stays Nothing until LoadDev runs, so a button clicked before then throws a
    ''' NullReferenceException that its Catch logs.
    ''' </summary>
    Private m_ModBus As Cls_ModBus
    ''' <summary>
    ''' IsVoltage reads this field, so LoadDev must set it before building rows or starting the
    ''' timer.
    ''' </summary>
    Private m_Dev As OBDELIA_XML_Parser.OBDELIAApplication.ModbusDev
    ''' <summary>
    ''' Holds the connect result; each tick shows it after a good read and "Read failed" after a bad
    ''' one, so the label recovers once reads succeed again.
    ''' </summary>
    Private m_strStatus As String

    Private ReadOnly Property IsVoltage() As Boolean
        Get
            ' Either flag picks the eight-channel voltage layout; the tick uses isMicroVolt again
            ' only to choose the unit.
            Return m_Dev.isMicroVolt Or m_Dev.isVolt
        End Get
    End Property

    ''' <summary>
    ''' Connects to the device and starts TimeIORead when the connect succeeded.
    ''' </summary>
    Public Sub LoadDev(ByVal index As Integer, ByVal dev As OBDELIA_XML_Parser.OBDELIAApplication.ModbusDev)
        Try
            m_Dev = dev
            ' Only the micro-volt module gets the ranges that Check Errors reads back.
            btnCheckErrors.Enabled = dev.isMicroVolt
            ' The rows are rebuilt so their indices match the tick's loops (0-7 or 0-15), and each
            ' gets two blank subitems so SubItems(1) and SubItems(2) exist before the first read.
            lvInputs.Items.Clear()
            If IsVoltage Then
                For i As Integer = 1 To 8
                    lvInputs.Items.Add("Channel " & i).SubItems.AddRange({"", ""})
                Next
            Else
                For i As Integer = 0 To 15
                    lvInputs.Items.Add("Input " & i).SubItems.AddRange({"", ""})
                Next
            End If

            m_ModBus = New Cls_ModBus
            If m_ModBus.Initialize(dev) Then
                ' A connect whose device check fails still counts as success here, so the timer
                ' starts and only the status text differs.
                m_strStatus = If(m_ModBus.IsInitialized, "Connected", "Connected, device check failed")
                ' The timer starts only after a successful connect, so a failed connect leaves the
                ' value columns blank.
                TimeIORead.Enabled = True
            Else
                m_strStatus = "Not connected - connect failed"
                Logging.LogError("[ModBusPanel LoadDev] ModBus " & index + 1 & " failed to connect to port " & dev.IP.RemotePort, False)
            End If
            lblStatus.Text = m_strStatus
        Catch ex As Exception
            Logging.LogError("[ModBusPanel LoadDev] " & ex.Message, False)
        End Try
    End Sub

    Private Sub TimeIORead_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeIORead.Tick
        Try
            Dim bOK As Boolean
            If IsVoltage Then
                Dim dVolts(7) As Double
                Dim iStatus(7) As Integer
                ' And, not AndAlso, makes the status read run even when the voltage read fails;
                ' the rows change only when both reads succeed.
                bOK = m_ModBus.GetVoltRead(dVolts(0), dVolts(1), dVolts(2), dVolts(3), dVolts(4), dVolts(5), dVolts(6), dVolts(7)) And
                      m_ModBus.GetVoltStatus(iStatus(0), iStatus(1), iStatus(2), iStatus(3), iStatus(4), iStatus(5), iStatus(6), iStatus(7))
                If bOK Then
                    For i As Integer = 0 To 7
                        ' With three decimals, a reading of 1.23456 shows as "1.235 mV" on a
                        ' micro-volt module and "1.235 V" otherwise.
                        lvInputs.Items(i).SubItems(1).Text = dVolts(i).ToString("0.000") & If(m_Dev.isMicroVolt, " mV", " V")
                        lvInputs.Items(i).SubItems(2).Text = Cls_ModBus.CheckVoltStatus(iStatus(i))
                    Next
                End If
            Else
                bOK = m_ModBus.Digital_Input()
                If bOK Then
                    For i As Integer = 0 To 15
                        lvInputs.Items(i).SubItems(1).Text = If(m_ModBus.IO_Inputs(i), "On", "Off")
                    Next
                End If
            End If
            lblStatus.Text = If(bOK, m_strStatus, "Read failed")
        Catch ex As Exception
            Logging.LogError("[ModBusPanel TimeIORead_Tick] " & ex.Message, False)
        End Try
    End Sub

    Private Sub btnOutput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOutput.Click
        Try
            lblOutput.Text = "Output: " & m_ModBus.Output(tbHex.Text)
        Catch ex As Exception
            Logging.LogError("[ModBusPanel btnOutput_Click] " & ex.Message, False)
        End Try
    End Sub

    Private Sub btnCoil_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCoilOn.Click, btnCoilOff.Click
        Try
            ' Both buttons share this handler: On writes True to the coil numbered in nudCoil, Off
            ' writes False.
            m_ModBus.SetSingleCoil(CInt(nudCoil.Value), sender Is btnCoilOn)
        Catch ex As Exception
            Logging.LogError("[ModBusPanel btnCoil_Click] " & ex.Message, False)
        End Try
    End Sub

    Private Sub btnWink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWink.Click
        Try
            m_ModBus.Wink()
        Catch ex As Exception
            Logging.LogError("[ModBusPanel btnWink_Click] " & ex.Message, False)
        End Try
    End Sub

    Private Sub btnCheckErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckErrors.Click
        Try
            Dim strStatus As String = String.Empty
            Dim bErrors As Boolean = m_ModBus.CheckErrorsVolt(strStatus)
            ' The status text is shown whether or not errors were found, with the verdict on the
            ' line below it.
            tbErrors.Text = strStatus & vbCrLf & If(bErrors, "Errors found", "No errors")
        Catch ex As Exception
            Logging.LogError("[ModBusPanel btnCheckErrors_Click] " & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the connection when the panel goes.
    ''' </summary>
    Private Sub ModBusPanel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' The timer stops before the connection is disposed, so no tick can use it afterwards;
            ' clearing the field sends any later click into its Catch.
            TimeIORead.Enabled = False
            If m_ModBus IsNot Nothing Then m_ModBus.Dispose()
            m_ModBus = Nothing
        Catch ex As Exception
            Logging.LogError("[ModBusPanel Disposed] " & ex.Message, False)
        End Try
    End Sub

End Class
