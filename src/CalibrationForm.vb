' Guides an operator through calibrating one IO board's 32 voltage channels and its sink and
' source current readings, storing offsets and scales in a working IOB_Calibration. The button
' handlers run the sequence as polling loops. Each step sets CalSTATE, requests a voltage read,
' and waits until CALIOBoard_MsgReceived stores the reply in that state's slot and sets
' blnCALStateDone. Operator input comes through QueryUser and QueryUserResistor, which wait for
' flags set by the OK, Cancel and resistor buttons. The current calibration needs channel 1's
' measured voltage and the entered resistor value, so it runs only after the voltage channels are
' done.
Imports IOBoard2.IOBoardConstants
Imports IOBoard2.Logging
Imports OBDELIA_XML_Parser.OBDELIAApplication

Public Class CalibrationForm
    ''' <summary>
    ''' Working calibration that both calibration runs write into and IO_Settings returns.
    ''' </summary>
    Dim myCurrent As New IOB_Calibration
    ''' <summary>
    ''' Set by either cancel button and polled by every wait loop, so one click stops whichever step
    ''' is waiting.
    ''' </summary>
    Dim CalCancel As Boolean
    Dim CalOkay As Boolean
    ''' <summary>
    ''' Selects the slot that the next VoltRead reply fills. States 1–5 hold unbiased channel
    ''' readings, 6–10 biased readings, 11–15 sink/source offsets and 16–20 sink/source biased
    ''' readings.
    ''' </summary>
    Dim CalSTATE As Integer
    ''' <summary>
    ''' ResCancel and ResOkay end the resistor panel's wait; only BtnResistorOk sets ResOkay, and
    ''' only after it has stored ResValue.
    ''' </summary>
    Dim ResCancel As Boolean
    Dim ResOkay As Boolean

    ''' <summary>
    ''' Resistor value typed by the operator; it is the divisor for ICurrent.
    ''' </summary>
    Dim ResValue As Single
    ''' <summary>
    ''' Expected current through the resistor, from Channel1_VBIAS and ResValue; it is the numerator
    ''' of both current scales.
    ''' </summary>
    Dim ICurrent As Single
    Dim SinkOffset As Single
    Dim SourceOffset As Single
    ''' <summary>
    ''' Voltage the operator measured on channel 1, kept from the first calibration step for the
    ''' current calculation.
    ''' </summary>
    Dim Channel1_VBIAS As Single
    ''' <summary>
    ''' Channel under calibration; the message handler parses this channel's field for states 1–10.
    ''' </summary>
    Dim Channel As Integer

    ''' <summary>
    ''' Only indexes 0 to 4 of these arrays are written or read; each state maps to one index.
    ''' </summary>
    ReadOnly ReadingVolt1(5) As Int32
    ReadOnly ReadingVolt2(5) As Int32
    ReadOnly SinkCurrent(4) As Int32
    ReadOnly SinkCurrent2(4) As Int32
    ReadOnly SourceCurrent(4) As Int32
    ReadOnly SourceCurrent2(4) As Int32
    ''' <summary>
    ''' Handshake flag: the wait functions clear it before a request and the message handler sets it
    ''' on the reply.
    ''' </summary>
    Dim blnCALStateDone As Boolean
    ''' <summary>
    ''' Messages from any other board are ignored, and all bias and read requests go to this board.
    ''' </summary>
    Public Property BoardID As Integer

#Region "Properties"
    ''' <summary>
    ''' Returns the working calibration itself, so the caller sees every value written during a run.
    ''' </summary>
    Public Property IO_Settings() As IOB_Calibration
        Get
            Return myCurrent
        End Get
        Set(value As IOB_Calibration)
            ' The form calibrates a copy, so Cancel leaves the caller's calibration unchanged.
            myCurrent = New IOB_Calibration
            With myCurrent.ScaleFactor
                .sink_current.scale = value.ScaleFactor.sink_current.scale
                .sink_current.Offset = value.ScaleFactor.sink_current.Offset
                .source_current.scale = value.ScaleFactor.source_current.scale
                .source_current.Offset = value.ScaleFactor.source_current.Offset
            End With
            ' Copies 32 channels, so the incoming calibration must hold at least indexes 0 to 31.
            For Index As Integer = 0 To 31
                myCurrent.Voltages.Channel(Index).ScaleFactor = value.Voltages.Channel(Index).ScaleFactor
                myCurrent.Voltages.Channel(Index).Offset = value.Voltages.Channel(Index).Offset
            Next
        End Set
    End Property
#End Region

#Region "Calibration "
    ''' <summary>
    ''' Only raises the flag; the loop waiting at that moment sees it within one poll and returns.
    ''' </summary>
    Private Sub BtnCalCancel_Click(sender As Object, e As EventArgs) Handles btnCalCancel.Click
        CalCancel = True
    End Sub

    Private Sub BtnCalOK_Click(sender As Object, e As EventArgs) Handles btnCalOK.Click
        CalOkay = True
    End Sub

    ''' <summary>
    ''' Stores the reply to a pending read in the slot chosen by CalSTATE. It must run while a wait
    ''' loop is polling, because setting blnCALStateDone is what lets that loop continue.
    ''' </summary>
    Public Sub CALIOBoard_MsgReceived(Board As Integer, dataType As MsgType, StrData As String)
        Dim TempValue As Integer
        ' Filters on both type and board, so replies for other boards never end a wait.
        If dataType = MsgType.VoltRead AndAlso Board = BoardID Then
            ' For states 1–10 the reading comes from the calibrated channel's field. TempValue
            ' starts at 0 on each call and keeps that value if parsing fails.
            If CalSTATE < 11 Then ParseVoltage(StrData, Channel, TempValue)
            Select Case CalSTATE
                Case 1
                    ReadingVolt1(0) = TempValue
                Case 2
                    ReadingVolt1(1) = TempValue
                Case 3
                    ReadingVolt1(2) = TempValue
                Case 4
                    ReadingVolt1(3) = TempValue
                Case 5
                    ReadingVolt1(4) = TempValue
                Case 6
                    ReadingVolt2(0) = TempValue
                Case 7
                    ReadingVolt2(1) = TempValue
                Case 8
                    ReadingVolt2(2) = TempValue
                Case 9
                    ReadingVolt2(3) = TempValue
                Case 10
                    ReadingVolt2(4) = TempValue
                Case 11
                    ' States 11–20 ignore Channel and read fields 40 and 41 as sink and source.
                    ' State 11 stores into index 0, and state 15 into index 4.
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent(CalSTATE - 11) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent(CalSTATE - 11) = TempValue
                Case 12
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent(CalSTATE - 11) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent(CalSTATE - 11) = TempValue
                Case 13
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent(CalSTATE - 11) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent(CalSTATE - 11) = TempValue
                Case 14
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent(CalSTATE - 11) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent(CalSTATE - 11) = TempValue
                Case 15
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent(CalSTATE - 11) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent(CalSTATE - 11) = TempValue
                ' The biased phase uses the second pair of arrays with index CalSTATE − 16, so
                ' state 16 maps to index 0.
                Case 16
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent2(CalSTATE - 16) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent2(CalSTATE - 16) = TempValue
                Case 17
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent2(CalSTATE - 16) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent2(CalSTATE - 16) = TempValue
                Case 18
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent2(CalSTATE - 16) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent2(CalSTATE - 16) = TempValue
                Case 19
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent2(CalSTATE - 16) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent2(CalSTATE - 16) = TempValue
                Case 20
                    ParseVoltage(StrData, 40, TempValue)
                    SinkCurrent2(CalSTATE - 16) = TempValue
                    ParseVoltage(StrData, 41, TempValue)
                    SourceCurrent2(CalSTATE - 16) = TempValue

            End Select

            ' This is set for any VoltRead message of this board, even one whose state matches no
            ' case. Any such reply ends the current wait.
            blnCALStateDone = True
        End If
    End Sub

    ''' <summary>
    ''' Takes a two-character field for the channel from the reply string. Mid is 1-based, so index
    ''' 0 starts at character 8 and index 40 at character 88.
    ''' </summary>
    Private Shared Sub ParseVoltage(strData As String, index As Integer, ByRef Reading As Integer)
        Try
            ' If the string is too short or the conversion throws, Reading keeps its previous
            ' value and only an error is logged.
            Reading = Asc2Short(Mid(strData, (2 * index) + 8, 2))
        Catch ex As Exception
            LogError("[CalibrationForm ParseVoltage] : Error reading channel Voltages: " & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Quick calibration measures only channels 1 and 9. The first result is copied to channels 0–7
    ''' and the second to 8–31, and then the current calibration runs.
    ''' </summary>
    Private Sub BtnQuickCal_Click(sender As Object, e As EventArgs) Handles btnQuickCal.Click
        Dim TempSlope As Double
        Dim TempOffset As Integer
        Dim count As Integer
        Try
            btnQuickCal.Visible = False
            btnFullCal.Visible = False
            CalCancel = False
            count = 0
            ' The result is ignored; Cancel here sets CalCancel, so the While loop below never
            ' starts.
            QueryUser("Ensure that the all terminals on the board our clear", False)
            While CalCancel = False
                If DoCalibration(count, TempSlope, TempOffset) Then
                    ' tbPrompt still holds the voltage typed for channel 1, because DoCalibration
                    ' clears it only when the next step starts.
                    If count = 0 Then Channel1_VBIAS = CSng(tbPrompt.Text)
                    ' count is 0 on the first pass and 8 on the second, so this branch handles the
                    ' second measured channel.
                    If count = 8 Then   'Just do first and last channel find better way to assingn
                        For Index = 8 To 31
                            myCurrent.Voltages.Channel(Index).ScaleFactor = TempSlope
                            myCurrent.Voltages.Channel(Index).Offset = TempOffset
                        Next
                        ' Removes all biases before the operator fits the resistor.
                        FrmMain.M_IOBoard.NOBiasAllChannels(BoardID)
                        If QueryUserResistor(True) = False Then LogError("Error in querying user resistor", False)
                        ' If the resistor panel was cancelled, CalCancel is now True, so the loop
                        ' ends after count moves to 16 without reaching Exit While.
                        If ResOkay Then
                            FrmMain.M_IOBoard.NOBiasAllChannels(BoardID)
                            Pause(100)
                            If Not GetCurrentSinkSource() Then LogError("Error in getting current sink source", False)
                            FrmMain.M_IOBoard.BiasBoard(BoardID, BoardBiases.GVBias, 1)
                            Pause(100)
                            Exit While
                        End If
                    Else
                        For Index = 0 To 7
                            myCurrent.Voltages.Channel(Index).ScaleFactor = TempSlope
                            myCurrent.Voltages.Channel(Index).Offset = TempOffset
                        Next
                    End If

                    ' Moves from channel 0 to channel 8.
                    count = count + 8
                Else
                    ' Leaves the failure text shown by DoCalibration visible before it is
                    ' replaced.
                    Pause(3000)
                    btnCalCancel.Visible = False
                    lblVALPrompt.Text = "Calibration Failed"
                    Pause(3000)
                    Exit While
                End If

            End While
        Catch ex As Exception
            LogError("[CalibrationForm btnQuickCal] Failed: " & ex.Message, False)
        Finally
            ' Reset_Cal runs after success, failure, cancel or an exception, so the start buttons
            ' always come back.
            Pause(3000)
            Reset_Cal()
        End Try
    End Sub

    ''' <summary>
    ''' Full calibration measures each of the 32 channels in turn, then runs the current calibration
    ''' once after the last one.
    ''' </summary>
    Private Sub BtnFullCal_Click(sender As Object, e As EventArgs) Handles btnFullCal.Click
        Dim TempSlope As Double
        Dim TempOffset As Integer
        Dim count As Integer

        Try
            btnQuickCal.Visible = False
            btnFullCal.Visible = False
            CalCancel = False
            count = 0
            QueryUser("Ensure that the all terminals on the board our clear", False)
            While CalCancel = False
                If DoCalibration(count, TempSlope, TempOffset) Then
                    ' In this mode each channel gets its own result, stored at the index that was
                    ' measured.
                    myCurrent.Voltages.Channel(count).ScaleFactor = TempSlope
                    myCurrent.Voltages.Channel(count).Offset = TempOffset
                    ' Must be read before the next DoCalibration call clears tbPrompt.
                    If count = 0 Then Channel1_VBIAS = CSng(tbPrompt.Text)
                    count += 1
                    ' count reaches 32 after channel index 31 succeeds.
                    If count = 32 Then
                        FrmMain.M_IOBoard.NOBiasAllChannels(BoardID)
                        If QueryUserResistor(True) = False Then LogError("Error in querying user resistor", False)

                        If ResOkay Then
                            FrmMain.M_IOBoard.NOBiasAllChannels(BoardID)
                            Pause(100)
                            If Not GetCurrentSinkSource() Then LogError("Error in getting current sink source", False)
                            FrmMain.M_IOBoard.BiasBoard(BoardID, BoardBiases.GVBias, 1)
                            Pause(100)
                        End If
                        ' Ends the loop after the resistor step whether it was confirmed or
                        ' cancelled.
                        Exit While
                    End If

                Else
                    Pause(3000)
                    btnCalCancel.Visible = False
                    lblVALPrompt.Text = "Calibration Failed"
                    Pause(3000)
                    Exit While
                End If
            End While
        Catch ex As Exception
            LogError("[CalibrationForm btnFullCal] Failed: " & ex.Message, False)
        Finally
            Pause(500)
            Reset_Cal()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the form to its idle layout; any exception while setting controls is discarded.
    ''' </summary>
    Private Sub Reset_Cal()
        Try
            btnFullCal.Visible = True
            btnQuickCal.Visible = True
            tbPrompt.Visible = False
            tbPrompt.Text = ""
            btnCalOK.Visible = False
            btnCalCancel.Visible = False
            lblVALPrompt.Text = "Select a calibration to begin"
            lblVALPrompt.Visible = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Calibrates one channel in two phases. With no bias it takes five readings and keeps the
    ''' lowest as minOffset. With bias on, the operator enters the measured voltage and five
    ''' readings are averaged. The slope is that voltage over the average minus minOffset. Returns
    ''' False on timeout, cancel, a non-numeric entry, an unchanged reading or an exception.
    ''' </summary>
    Private Function DoCalibration(index As Integer, ByRef slope As Double, ByRef minOffset As Int32) As Boolean
        Dim bias As Double
        Dim totalVolt As Int32
        Dim timeoutCount As Integer = 0
        Try
            ' Clears the last entry so a value for the previous channel is never reused.
            tbPrompt.Text = Nothing
            Prompt.Visible = True
            Channel = index
            ' The offset phase reads with AllGVBiasOff applied.
            FrmMain.M_IOBoard.BiasBoard(BoardID, BoardBiases.AllGVBiasOff, Channel)
            lblVALPrompt.Text = "Calculating the Offset on Channel #" & Channel + 1

            ' Each pass sets CalSTATE to 1–5, so the replies fill ReadingVolt1(0) to
            ' ReadingVolt1(4).
            For X = 1 To 5
                CalSTATE = X
                If Not WaitForChannel() Then
                    If CalCancel = False And timeoutCount < 5 Then
                        timeoutCount += 1
                        ' Lowering X repeats the same state on the next pass. timeoutCount is
                        ' shared by both phases, so a channel gets five retries in all.
                        X -= 1
                    Else
                        lblVALPrompt.Text = "Board Failed to respond"
                        Return False
                    End If
                End If
            Next
            ' Minimum of the five readings; for 102, 100, 105, 101 and 103, minOffset is 100.
            minOffset = ReadingVolt1(0)
            For X = 0 To 4
                If minOffset > ReadingVolt1(X) Then minOffset = ReadingVolt1(X)
            Next

            ' The scale phase applies AllGVBiasOn before the operator measures at the terminals.
            FrmMain.M_IOBoard.BiasBoard(BoardID, BoardBiases.AllGVBiasOn, Channel)

            ' QueryUser returns False on Cancel, so the channel ends before the scale readings
            ' start.
            If Not QueryUser("Please measure the voltage of channel #" & Channel + 1 & " at the screw terminals enter it in the box below and press okay", True) Then
                lblVALPrompt.Text = "User Canceled"
                Return False
            End If
            ' An entry that is not numeric fails the channel, so no slope of 0 is stored.
            If Not IsNumeric(tbPrompt.Text) Then
                lblVALPrompt.Text = "The measured voltage must be a number"
                Return False
            End If
            bias = CDbl(tbPrompt.Text)

            lblVALPrompt.Text = "Calculating the scale on Channel #" & Channel + 1

            ' States 6–10 fill ReadingVolt2(0) to ReadingVolt2(4).
            For X = 6 To 10
                CalSTATE = X
                If Not WaitForChannel() Then
                    If CalCancel = False And timeoutCount < 5 Then
                        timeoutCount += 1
                        X -= 1
                    Else
                        lblVALPrompt.Text = "Board Failed to respond"
                        Return False
                    End If
                End If
            Next
            ' Five Int32 readings are summed and then divided as a Double, so the average keeps
            ' its fraction.
            For X = 0 To 4
                totalVolt = totalVolt + ReadingVolt2(X)
            Next

            Dim avgVolt As Double = totalVolt / 5.0

            ' Scale is volts per reading count above the lowest unbiased reading. With bias 5.0,
            ' minOffset 100 and avgVolt 2100, slope is 5.0 / 2000 = 0.0025. A biased average equal
            ' to minOffset has no scale, so the channel fails.
            If avgVolt = minOffset Then
                lblVALPrompt.Text = "Channel #" & Channel + 1 & " did not change with the bias"
                Return False
            End If
            slope = (bias / (avgVolt - minOffset))
            ' Leaves the board with GVBias set on this channel before the next step.
            FrmMain.M_IOBoard.BiasBoard(BoardID, BoardBiases.GVBias, Channel)
            Return True
        Catch ex As Exception
            LogError("[CalibrationForm DoCalibration] Failed: " & ex.Message, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Asks for a read of type 0 and waits up to 3000 ms, checking every 100 ms. Returns True only
    ''' if the message handler flagged a reply, and returns False at once on cancel.
    ''' </summary>
    Private Function WaitForChannel() As Boolean
        Dim Stime As Long = GetTime()
        blnCALStateDone = False
        ' The flag is cleared before the request so a late reply to an earlier read cannot satisfy
        ' this wait.
        FrmMain.M_IOBoard.RequestSingleVoltageRead(BoardID, 0)
        While (ElapsedTime(Stime) < 3000 And blnCALStateDone = False)
            Pause(100)
            If CalCancel Then
                Return False
            End If
        End While
        Return blnCALStateDone
    End Function

    ''' <summary>
    ''' Calibrates the sink and source current readings. It needs Channel1_VBIAS from channel 1 and
    ''' ResValue from the resistor panel, so it runs last. It takes the minimum of five unbiased
    ''' readings as the offsets and the average of five biased readings, then sets scale = ICurrent
    ''' / (average − offset).
    ''' </summary>
    Private Function GetCurrentSinkSource() As Boolean
        Dim X As Integer
        Dim timeoutCount As Integer = 0
        GetCurrentSinkSource = True
        Dim SinkChannel As Integer = 41
        Dim SourceChannel As Integer = 42
        Dim SinkTotal As Single
        Dim SourceTotal As Single
        Try

            ' For example, 5.0 V over 1000 gives (5.0 / 1000) × 1000 = 5.
            ICurrent = (Channel1_VBIAS / ResValue) * 1000
            lblVALPrompt.Text = "Calculating the Sink-Source(Offset) on Channels #" & SinkChannel + 1 & "(sink) and #" & SourceChannel + 1 & " (source)"
            ' States 11–15 fill SinkCurrent and SourceCurrent at indexes 0 to 4.
            For X = 11 To 15
                CalSTATE = X
                If Not WaitForSinkSource() Then
                    If CalCancel = False And timeoutCount < 5 Then
                        timeoutCount += 1
                        X -= 1
                    Else
                        lblVALPrompt.Text = "Board Failed to respond getting sink offset"
                        Return False
                    End If
                End If
            Next
            ' Offsets are the lowest of the five unbiased readings, found separately for sink and
            ' source.
            SinkOffset = SinkCurrent(0)
            SourceOffset = SourceCurrent(0)
            For X = 1 To 4
                If SinkOffset > SinkCurrent(X) Then SinkOffset = SinkCurrent(X)
                If SourceOffset > SourceCurrent(X) Then SourceOffset = SourceCurrent(X)
            Next
            lblVALPrompt.Text = "Calculating the Sink-Source(Scale) on Channels #" & SinkChannel + 1 & "(sink) and #" & SourceChannel + 1 & " (source)"

            ' PrimBiasOn and Card0GVBias are applied, with a 200 ms pause, before the biased
            ' readings start.
            FrmMain.M_IOBoard.BiasBoard(BoardID, BoardBiases.PrimBiasOn, 1)
            FrmMain.M_IOBoard.BiasBoard(BoardID, BoardBiases.Card0GVBias, 0)
            Pause(200)
            For X = 16 To 20
                CalSTATE = X
                If Not WaitForSinkSource() Then
                    ' timeoutCount carries over from the offset loop, so both phases together
                    ' allow five retries.
                    If CalCancel = False And timeoutCount < 5 Then
                        timeoutCount += 1
                        X -= 1
                    Else
                        lblVALPrompt.Text = "Board Failed to respond getting GVBias sink offset"
                        Return False
                    End If
                End If
            Next
            ' Totals are Single, so the averages keep fractions; for a sink total of 3000, SinkAvg
            ' is 600.
            For X = 0 To 4
                SinkTotal += SinkCurrent2(X)
                SourceTotal += SourceCurrent2(X)
            Next
            Dim SinkAvg As Single
            Dim SourceAvg As Single

            SinkAvg = (SinkTotal / 5)
            SourceAvg = (SourceTotal / 5)

            ' Clears every bias before the results are stored.
            FrmMain.M_IOBoard.NOBiasAllChannels(BoardID)
            Pause(100)

            ' With ICurrent 5, SinkOffset 100 and SinkAvg 600, the sink scale is 5 / 500 = 0.01.
            myCurrent.ScaleFactor.sink_current.Offset = SinkOffset
            myCurrent.ScaleFactor.source_current.Offset = SourceOffset
            myCurrent.ScaleFactor.sink_current.scale = ICurrent / (SinkAvg - SinkOffset)
            myCurrent.ScaleFactor.source_current.scale = ICurrent / (SourceAvg - SourceOffset)

            ' The result stays True, as it was set at the start; only the catch block sets False.
            MessageBox.Show("Calibration complete", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' The Catch clears the result that was set to True at the start.
            GetCurrentSinkSource = False
            LogError("[CalibrationForm GetCurrentSinkSource] Failed: " & ex.Message, False)
        End Try

    End Function

    ''' <summary>
    ''' Same wait as WaitForChannel, but it requests read type 1, which carries the sink and source
    ''' fields. An exception is logged and the current flag is returned.
    ''' </summary>
    Private Function WaitForSinkSource() As Boolean
        Try
            Dim Stime As Long = GetTime()
            blnCALStateDone = False
            ' The request goes out after the flag is cleared, so only a reply to this request can
            ' end the wait.
            FrmMain.M_IOBoard.RequestSingleVoltageRead(BoardID, 1)

            While (ElapsedTime(Stime) < 3000 And blnCALStateDone = False)
                Pause(100)
                If CalCancel Then
                    Return False
                End If
            End While
        Catch ex As Exception
            LogError("[CalibrationForm WaitForSinkSource] : " & ex.Message, False)
        End Try
        Return blnCALStateDone
    End Function

    ''' <summary>
    ''' Shows a prompt and waits until the operator presses OK or Cancel. Returns True only for OK;
    ''' the entered text stays in tbPrompt for the caller.
    ''' </summary>
    Private Function QueryUser(strMsg As String, input As Boolean) As Boolean
        CalOkay = False
        ' The text box is shown only when a value is needed; confirmation prompts hide it.
        If input Then
            tbPrompt.Visible = True
            tbPrompt.Focus()
        Else
            tbPrompt.Visible = False
        End If
        lblVALPrompt.Text = strMsg
        btnCalOK.Visible = True
        ' The loop ends only when the button handlers set CalOkay or CalCancel.
        While (CalOkay = False And CalCancel = False)
            Pause(100)
        End While
        btnCalOK.Visible = False
        tbPrompt.Visible = False
        Return CalOkay
    End Function

    ''' <summary>
    ''' Shows the resistor panel and waits until the operator confirms a numeric value or cancels.
    ''' Returns ResOkay, so cancel gives False.
    ''' </summary>
    Private Function QueryUserResistor(input As Boolean) As Boolean
        ResOkay = False
        If input Then
            Prompt.Visible = False
            ResCancel = False
            pnlResistor.Location = New Point(12, 9)
            pnlResistor.Visible = True
            tbResistor.Focus()
        Else
            Prompt.Visible = True
            ' With input False, ResCancel is set first, so the wait below ends at once and the
            ' result is False.
            ResCancel = True
            pnlResistor.Visible = False
        End If
        ' BtnResistorOk sets ResOkay only for numeric text, so an invalid entry keeps this loop
        ' waiting.
        While (ResOkay = False And ResCancel = False)
            Pause(100)
        End While
        pnlResistor.Visible = False
        Prompt.Visible = True
        Return ResOkay
    End Function

#End Region

#Region "Form Button Control"

    ''' <summary>
    ''' Closes with OK; the calibrated values stay in myCurrent and are read through IO_Settings.
    ''' </summary>
    Private Sub BtnWriteFile_Click(sender As Object, e As EventArgs) Handles btnWriteFile.Click
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes with Cancel; IO_Settings was given a copy, so the caller's original is untouched.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Sets ResValue before ResOkay, so by the time the waiting loop sees ResOkay the value is
    ''' stored.
    ''' </summary>
    Private Sub BtnResistorOk_Click(sender As Object, e As EventArgs) Handles btnResistorOk.Click
        If Not IsNumeric(tbResistor.Text) Then
            MessageBox.Show("Please enter numeric value for Resistor", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ResOkay = False
            tbResistor.Focus()
        Else
            ResValue = CSng(tbResistor.Text)
            ResOkay = True
        End If
    End Sub

    ''' <summary>
    ''' Ends the resistor wait and also raises CalCancel, which stops the calibration loop that
    ''' called it.
    ''' </summary>
    Private Sub BtnResistorCancel_Click(sender As Object, e As EventArgs) Handles btnResistorCancel.Click
        pnlResistor.Visible = False
        ResCancel = True
        ResOkay = False
        Prompt.Visible = True
        ' The calibration loops check CalCancel, so the current calibration is skipped and the run
        ' ends.
        CalCancel = True
    End Sub
End Class
