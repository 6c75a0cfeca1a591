' Drives a Modbus TCP board through the WSMBT control in one of three modes picked by the
' settings: microvolt inputs, volt inputs, or 16 digital coils. Initialize must run first. It
' stores the settings and connects to the dotted address built from the four IP parts. Then, by
' mode, it writes and verifies the volt ranges, accepts volt mode as is, or checks the fault
' registers, and records the outcome in m_blnInit. Output relies on that flag and on the
' ResponseData handler, which sets a shared flag when the device answers. Most failures are logged
' and turned into return values instead of being thrown.
Imports WSMBT

Public Class Cls_ModBus : Implements IDisposable

    ''' <summary>
    ''' SetVoltRanges writes these values unchanged to registers 0 and 1, and GetVoltRead turns each
    ''' into a scale factor, for example V_10 into 10000 and mV_78 into 78.
    ''' </summary>
    Public Enum ModbusVoltRange As Integer
        V_10 = 0
        V_5 = 1
        V_2_5 = 2
        V_1_25 = 3
        mV_625 = 4
        mV_313 = 5
        mV_156 = 6
        mV_78 = 7
    End Enum

    Structure Channel   'Channel Status Struct
        Public Item As String
        Public Value As Integer
    End Structure

    ''' <summary>
    ''' WithEvents lets MODBUS_OBJ_ResponseData attach to each new control that Initialize assigns
    ''' here.
    ''' </summary>
    Private WithEvents MODBUS_OBJ As WSMBTControl
    ''' <summary>
    ''' Set True only when Initialize's mode check passes; Output does nothing while it is False,
    ''' and Dispose clears it.
    ''' </summary>
    Private m_blnInit As Boolean = False
    Private m_Poll_Time As Long
    ''' <summary>
    ''' Set to four poll times by Initialize, so the default Poll_Time of 100 gives 400: the longest
    ''' Output waits for a response on each attempt.
    ''' </summary>
    Private m_Wait_Time As Long
    Private m_Settings As OBDELIA_XML_Parser.OBDELIAApplication.ModbusDev
    ''' <summary>
    ''' Filled by Digital_Input with 16 discrete inputs from address 0; read it after Digital_Input
    ''' returns True.
    ''' </summary>
    Public IO_Inputs(15) As Boolean
    ''' <summary>
    ''' Shared between the ResponseData handler, which sets it, and Output, which clears it before
    ''' each wait.
    ''' </summary>
    Private m_BlnResponse_1 As Boolean

    Public ReadOnly Property IsInitialized() As Boolean
        Get
            Return m_blnInit
        End Get
    End Property


    Public Function Initialize(inSettings As OBDELIA_XML_Parser.OBDELIAApplication.ModbusDev,
                               Optional Poll_Time As Integer = 100) As Boolean
        Dim error_code As Result
        ' The result stays True whenever the connect succeeds, even if the mode check fails, so
        ' callers must test IsInitialized to learn whether the device is usable.
        Initialize = True
        Try
            ' Re-initializing closes and disposes the previous control before a new one replaces
            ' it, whether or not its device check passed.
            If MODBUS_OBJ IsNot Nothing Then
                CloseConnection()
                MODBUS_OBJ.Dispose()
            End If
            MODBUS_OBJ = New WSMBTControl
            MODBUS_OBJ.LicenseKey("XXXX-XXXX-XXXX-XXXX-XXXX-XXXX")
            m_Settings = inSettings

            m_Poll_Time = Poll_Time
            ' Poll_Time 100 gives m_Wait_Time 400.
            m_Wait_Time = (m_Poll_Time * 4)

            error_code = MODBUS_OBJ.Connect(m_Settings.IP.IP1 & "." & m_Settings.IP.IP2 & "." & m_Settings.IP.IP3 & "." & m_Settings.IP.IP4, m_Settings.IP.RemotePort)
            ' Cleared before the mode checks, so a failed check on re-initialization cannot leave
            ' an earlier True in place.
            m_blnInit = False
            If error_code = Result.NO_ERROR Then
                m_blnInit = False
                ' Microvolt mode writes the configured ranges, then reads them back with the
                ' channel status; only a clean CheckErrorsVolt sets the flag.
                If m_Settings.isMicroVolt Then
                    If SetVoltRanges() Then
                        Dim strmiChk As String = String.Empty
                        If Not CheckErrorsVolt(strmiChk) Then
                            m_blnInit = True
                        End If
                    Else
                        Logging.LogError("(cls_ModBus) Initialize Failed to Set Voltage Range on device!!", False)
                    End If
                ElseIf m_Settings.isVolt Then
                    m_blnInit = True
                Else
                    ' Output returns False at once while m_blnInit is False, as it is here, so
                    ' this branch always goes on to CheckForErrorsIO, and that result decides
                    ' digital mode.
                    If Not Output("0000") Then
                        If Not CheckForErrorsIO() Then
                            m_blnInit = True
                        End If
                    Else

                    End If
                End If
            Else
                Logging.LogEvent("(cls_ModBus) Initialize  Failed to connect to ModBus  " & error_code.ToString, False)
                m_blnInit = False
                Return False
            End If
        Catch ex As Exception
            ' Right(..., 3) keeps only the last three characters of the stack trace; this class
            ' uses it throughout as a short line marker in logs.
            Logging.LogError("(cls_ModBus) Initialize: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Returns True when any fault bit is set in input registers 0 and 1. A read error is logged
    ''' and also gives True, since the board could not be checked.
    ''' </summary>
    Private Function CheckForErrorsIO() As Boolean
        Dim IO_Faults As Boolean
        Dim Fault_Str As String
        Dim IO_Fault As Boolean
        Dim inputs(15) As Short

        Try
            Dim error_code As Result
            ' Reads two input registers from address 0 of unit 1 into entries 0 and 1; the other
            ' entries stay zero.
            error_code = MODBUS_OBJ.ReadInputRegisters(1, 0, 2, inputs)
            If error_code <> Result.NO_ERROR Then
                Throw New Exception("(cls_ModBus) CheckForErrorsIO  Error - " & error_code.ToString)
            End If
            IO_Fault = False
            Fault_Str = "Error Msg received from the ModBUS Digiital I\O : " & vbCrLf
            ' Short is signed, so a register with bit 15 set reads as negative; for example &H8000
            ' reads as -32768.
            If inputs(0) < 0 Then
                IO_Fault = True
                Fault_Str = Fault_Str & "NV memory Fault" & vbCrLf
            End If
            If (inputs(0) And &H1) > 0 Then
                IO_Fault = True
                Fault_Str = Fault_Str & "Watch Dog Fault" & vbCrLf
            End If

            If (inputs(1) And &H4) > 0 Then
                IO_Fault = True
                Fault_Str = Fault_Str & "General IO Fault" & vbCrLf
            End If
            If (inputs(1) And &H2) > 0 Then
                IO_Fault = True
                Fault_Str = Fault_Str & "Over Voltage Fault" & vbCrLf
            End If
            If (inputs(1) And &H1) > 0 Then
                IO_Fault = True
                Fault_Str = Fault_Str & "Thermal Fault" & vbCrLf
            End If

            ' All faults found are joined into a single log entry.
            If IO_Fault Then
                IO_Faults = True
                Logging.LogError("(cls_ModBus) CheckForErrorsIO: " & Fault_Str, False)
            Else
                IO_Faults = False
            End If
        Catch ex As Exception
            IO_Faults = True
            Logging.LogError("(cls_ModBus) CheckForErrorsIO: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 4), False)
        End Try
        Return IO_Faults
    End Function


    ''' <summary>
    ''' Does nothing before Initialize has created a control; a failure to close is logged, not
    ''' raised.
    ''' </summary>
    Public Sub CloseConnection()
        Try
            If MODBUS_OBJ IsNot Nothing Then MODBUS_OBJ.Close()
        Catch ex As Exception
            Logging.LogError("cls_ModBus) CloseConnection: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
        End Try
    End Sub


    Public Sub SetSingleCoil(i As Integer, bol As Boolean)
        Try
            ' The returned Result is discarded; only exceptions reach the log.
            MODBUS_OBJ.WriteSingleCoil(1, i, bol)
        Catch ex As Exception
            Logging.LogError("cls_ModBus) SetSingleCoil: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
        End Try
    End Sub


    ''' <summary>
    ''' Writes 20 in microvolt mode, or 37 otherwise, to register 1 at unit address 0; a failed
    ''' write is only logged.
    ''' </summary>
    Public Sub Wink()
        Try
            Dim error_code As Result
            If m_Settings.isMicroVolt Then
                error_code = MODBUS_OBJ.WriteSingleRegister(0, 1, 20)
                If error_code <> Result.NO_ERROR Then
                    Logging.LogError("(cls_ModBus) Wink m_BlnisVol(True) - cannot WriteSingleRegister - " & error_code.ToString, False)
                End If
            ElseIf Not m_Settings.isMicroVolt Then
                error_code = MODBUS_OBJ.WriteSingleRegister(0, 1, 37)
                If error_code <> Result.NO_ERROR Then
                    Logging.LogError("(cls_ModBus) Wink m_BlnisVol(False) - cannot WriteSingleRegister - " & error_code.ToString, False)
                End If
            End If
        Catch ex As Exception
            Logging.LogError("(cls_ModBus) Wink: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 4), False)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True on a failed read, a range mismatch or a channel fault and fills strStatus with
    ''' one line per channel. Entries 0 and 1 hold the ranges that SetVoltRanges wrote.
    ''' </summary>
    Public Function CheckErrorsVolt(ByRef strStatus As String) As Boolean
        Dim strError As String = String.Empty
        Dim Volt_Inputs(8) As Short
        Dim error_code As Result
        Try
            strStatus = ""
            ' Reads eight registers starting at address 1 into entries 0 to 7; entry 8 is not
            ' filled.
            error_code = MODBUS_OBJ.ReadInputRegisters(1, 1, 8, Volt_Inputs)
            If error_code <> Result.NO_ERROR Then
                Logging.LogError("(cls_ModBus) CheckErrorsVolt ReadInputRegisters Error - " & error_code.ToString, False)
                strStatus = "Modbus Channel Status read failed - " & error_code.ToString
                Return True
            End If
            Dim blnFault As Boolean = False
            If Volt_Inputs(0) <> m_Settings.VoltRange13 Then
                strError &= "Range Mismatch 1-3 Val: " & Volt_Inputs(0) & " <> " & m_Settings.VoltRange13 & vbCrLf
                blnFault = True
            End If
            If Volt_Inputs(1) <> m_Settings.VoltRange46 Then
                strError &= "Range Mismatch 4-6 Val: " & Volt_Inputs(1) & " <> " & m_Settings.VoltRange46 & vbCrLf
                blnFault = True
            End If

            strStatus = "Modbus Channel Status" & vbCrLf
            For i As Integer = 2 To 7
                ' The low two bits are the status code, decoded as in CheckVoltStatus; for example
                ' a register value of 6 (binary 110) gives 2, Under Range.
                Dim status As Byte = Volt_Inputs(i) And &H3
                If status = &H3 Then
                    ' Entries 2 to 7 are channels 1 to 6.
                    strStatus = strStatus & "Channel " & i - 1 & " : Not Used" & vbCrLf
                ElseIf status = &H2 Then
                    strError = strError & " Channel " & i - 1 & " : Under Range" & vbCrLf
                    strStatus = strStatus & " Channel " & i - 1 & " : Under Range" & vbCrLf
                    blnFault = True
                ElseIf status = &H1 Then
                    strError = strError & " Channel " & i - 1 & " : Over Range" & vbCrLf
                    strStatus = strStatus & " Channel " & i - 1 & " : Over Range" & vbCrLf
                    blnFault = True
                Else
                    strStatus = strStatus & " Channel " & i - 1 & " : In Range" & vbCrLf
                End If
            Next
            ' strError, which includes range mismatches, only goes to the log; strStatus returns
            ' just the per-channel lines.
            If blnFault Then
                CheckErrorsVolt = True
                Logging.LogError("cls_ModBus) CheckErrorsVolt: " & strError, False)
            Else
                CheckErrorsVolt = False
            End If
        Catch ex As Exception
            CheckErrorsVolt = True
            Logging.LogError("cls_ModBus) CheckErrorsVolt: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
        End Try
    End Function


    Public Function Digital_Input() As Boolean
        Try
            Dim error_code As Result
            Digital_Input = False
            ' Fills the public IO_Inputs with 16 discrete inputs from address 0 of unit 1.
            error_code = MODBUS_OBJ.ReadDiscreteInputs(1, 0, 16, IO_Inputs)
            If error_code <> Result.NO_ERROR Then
                Logging.LogError("(cls_ModBus) Digital_Input ReadDescreteInputs Error - " & error_code.ToString, False)
            Else
                Digital_Input = True
            End If
        Catch ex As Exception
            Logging.LogError("cls_ModBus) Digital_Input: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
            Digital_Input = False
        End Try
    End Function
    ''' <summary>
    ''' Returns each channel's two-bit status code for CheckVoltStatus to turn into text; False on a
    ''' read error or an exception.
    ''' </summary>
    Public Function GetVoltStatus(ByRef Channel1 As Integer, ByRef Channel2 As Integer,
                                  ByRef Channel3 As Integer, ByRef Channel4 As Integer,
                                  ByRef Channel5 As Integer, ByRef Channel6 As Integer,
                                  ByRef Channel7 As Integer, ByRef Channel8 As Integer) As Boolean
        GetVoltStatus = False
        Dim iReadings(7) As Short
        Try
            ' Volt mode reads no status registers and reports every channel as 0, which
            ' CheckVoltStatus shows as In Range.
            If m_Settings.isVolt Then
                Channel1 = 0
                Channel2 = 0
                Channel3 = 0
                Channel4 = 0
                Channel5 = 0
                Channel6 = 0
                Channel7 = 0
                Channel8 = 0
                GetVoltStatus = True
            Else
                Dim error_code As Result
                ' Starting at address 3 matches CheckErrorsVolt, where entry 2 of a read from
                ' address 1, that is register 3, is channel 1.
                error_code = MODBUS_OBJ.ReadInputRegisters(1, 3, 8, iReadings)
                If error_code <> Result.NO_ERROR Then
                    Logging.LogError("(cls_ModBus) GetVoltStatus ReadInputRegisters Error - " & error_code.ToString, False)
                    Return False
                End If
                Channel1 = iReadings(0) And &H3
                Channel2 = iReadings(1) And &H3
                Channel3 = iReadings(2) And &H3
                Channel4 = iReadings(3) And &H3
                Channel5 = iReadings(4) And &H3
                Channel6 = iReadings(5) And &H3
                ' Only six channels carry status; channels 7 and 8 are always reported as 3, Not
                ' Used.
                Channel7 = &H3
                Channel8 = &H3
                GetVoltStatus = True
            End If
        Catch ex As Exception
            Logging.LogError("cls_ModBus) GetVoltStatus: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
        End Try
    End Function


    ''' <summary>
    ''' Returns scaled readings through the ByRef arguments and True when the device read succeeds;
    ''' the arguments are left unchanged on a read error.
    ''' </summary>
    Public Function GetVoltRead(ByRef volt1 As Double, ByRef volt2 As Double,
                                ByRef volt3 As Double, ByRef volt4 As Double,
                                ByRef volt5 As Double, ByRef volt6 As Double,
                                ByRef volt7 As Double, ByRef volt8 As Double) As Boolean
        GetVoltRead = False
        Dim iReadings(8) As Short
        Dim Scale As Long
        Try
            If m_Settings.isMicroVolt Then
                Dim error_code As Result
                ' Microvolt mode reads eight registers from address 9; only the first six are
                ' used, and their scale is set per channel group by VoltRange13 and VoltRange46.
                error_code = MODBUS_OBJ.ReadInputRegisters(1, 9, 8, iReadings)
                If error_code <> Result.NO_ERROR Then
                    Logging.LogError("(cls_ModBus) GetVoltRead ReadInputRegisters Error - " & error_code.ToString, False)
                Else
                    ' A range outside the enum leaves Scale at 0, so channels 1 to 3 read 0.
                    Select Case m_Settings.VoltRange13
                        Case ModbusVoltRange.V_10
                            Scale = 10000
                        Case ModbusVoltRange.V_5
                            Scale = 5000
                        Case ModbusVoltRange.V_2_5
                            Scale = 2500
                        Case ModbusVoltRange.V_1_25
                            Scale = 1250
                        Case ModbusVoltRange.mV_625
                            Scale = 625
                        Case ModbusVoltRange.mV_313
                            Scale = 313
                        Case ModbusVoltRange.mV_156
                            Scale = 156
                        Case ModbusVoltRange.mV_78
                            Scale = 78
                    End Select

                    ' In VB, / always divides in floating point, so nothing is truncated; for
                    ' example a reading of 10000 with V_5 gives 10000 / 20000 * 5000 = 2500.
                    volt1 = iReadings(0) / 20000 * Scale
                    volt2 = iReadings(1) / 20000 * Scale
                    volt3 = iReadings(2) / 20000 * Scale

                    ' A range here that matches no case keeps the scale chosen for channels 1 to
                    ' 3.
                    Select Case m_Settings.VoltRange46
                        Case ModbusVoltRange.V_10
                            Scale = 10000
                        Case ModbusVoltRange.V_5
                            Scale = 5000
                        Case ModbusVoltRange.V_2_5
                            Scale = 2500
                        Case ModbusVoltRange.V_1_25
                            Scale = 1250
                        Case ModbusVoltRange.mV_625
                            Scale = 625
                        Case ModbusVoltRange.mV_313
                            Scale = 313
                        Case ModbusVoltRange.mV_156
                            Scale = 156
                        Case ModbusVoltRange.mV_78
                            Scale = 78
                    End Select

                    volt4 = iReadings(3) / 20000 * Scale
                    volt5 = iReadings(4) / 20000 * Scale
                    volt6 = iReadings(5) / 20000 * Scale
                    volt7 = 0
                    volt8 = 0

                    GetVoltRead = True
                End If
            Else
                Dim error_code As Result
                ' This branch reads nine registers from address 0 and converts the first eight on
                ' a fixed scale of 10 over 30000; for example a reading of 15000 gives 5.
                error_code = MODBUS_OBJ.ReadInputRegisters(1, 0, 9, iReadings)
                If error_code <> Result.NO_ERROR Then
                    Logging.LogError("(cls_ModBus) GetVoltRead ReadInputRegisters Error - " & error_code.ToString, False)
                Else
                    Scale = 10
                    volt1 = iReadings(0) / 30000 * Scale
                    volt2 = iReadings(1) / 30000 * Scale
                    volt3 = iReadings(2) / 30000 * Scale
                    volt4 = iReadings(3) / 30000 * Scale
                    volt5 = iReadings(4) / 30000 * Scale
                    volt6 = iReadings(5) / 30000 * Scale
                    volt7 = iReadings(6) / 30000 * Scale
                    volt8 = iReadings(7) / 30000 * Scale

                    GetVoltRead = True
                End If
            End If
        Catch ex As Exception
            GetVoltRead = False
            Logging.LogError("cls_ModBus) GetVoltRead: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
        End Try

    End Function


    ''' <summary>
    ''' Any valid response from the device; Output waits for this after its ReadCoils.
    ''' </summary>
    Private Sub MODBUS_OBJ_ResponseData(ByVal FunctionCode As Byte) Handles MODBUS_OBJ.ResponseData
        m_BlnResponse_1 = True
    End Sub


    ''' <summary>
    ''' Sets all 16 coils from a hex string of up to four digits and returns True once a readback
    ''' matches; False when not initialized, after four failed attempts, or on an exception.
    ''' </summary>
    Public Function Output(StrHEX As String) As Boolean
        Dim error_code As Result
        Dim dRelays() As Boolean
        Dim bResponse(15) As Boolean
        Dim bCoils(15) As Boolean

        Try
            Dim tmr As Long
            Dim bAllow As Boolean
            If m_blnInit Then
                ' Padding to four digits gives 16 flags, one per coil, in the order
                ' HexStringToBoolArray returns them; for example "F" becomes "000F".
                StrHEX = Utils.Utils.LeftFillWithZeros(StrHEX, 4)
                dRelays = Utils.Utils.HexStringToBoolArray(StrHEX)

                m_BlnResponse_1 = False
                Dim iCnt As Integer = 0
                Dim bFailure As Boolean = False
                ' Each pass is one attempt: pause, write all coils, pause, read them back, then
                ' wait for a response.
                While Not m_BlnResponse_1 And Not bFailure

                    Call Systime.Pause(m_Poll_Time)
                    For i As Integer = 0 To 15
                        bResponse(i) = dRelays(i)
                    Next
                    error_code = MODBUS_OBJ.WriteMultipleCoils(1, 0, 16, bResponse)
                    ' A failed write or read is only logged; the response wait and the readback
                    ' comparison still decide whether the attempt counts.
                    If error_code <> Result.NO_ERROR Then
                        Logging.LogError("(cls_ModBus)  Output  WriteMultipleCoils  Error - Line# 813 " & error_code.ToString, False)
                    End If

                    Call Systime.Pause(m_Poll_Time)
                    error_code = MODBUS_OBJ.ReadCoils(1, 0, 16, bCoils)
                    If error_code <> Result.NO_ERROR Then
                        Logging.LogError("(cls_ModBus)  Output  ReadCoils Error - Line# 825 " & error_code.ToString, False)
                    End If

                    tmr = Systime.GetTime
                    bAllow = False

                    ' Cleared after both requests are sent, so the wait below ends only on a
                    ' response event raised after this point or on timeout.
                    m_BlnResponse_1 = False
                    While Not m_BlnResponse_1 And Not bAllow
                        Systime.Pause(10)
                        ' Polls every 10 until ResponseData fires or m_Wait_Time has passed.
                        If Systime.ElapsedTime(tmr) > m_Wait_Time Then bAllow = True
                    End While


                    ' A response is not enough on its own: the coils read back must equal the
                    ' requested pattern, and any mismatch counts as a failed attempt.
                    If m_BlnResponse_1 Then
                        For i As Integer = 0 To 15
                            If bCoils(i) <> dRelays(i) Then
                                m_BlnResponse_1 = False
                                Exit For
                            End If
                        Next
                    End If
                    If Not m_BlnResponse_1 Then
                        iCnt += 1
                        ' iCnt reaches 4 on the fourth failure, so at most four attempts are made
                        ' before Output gives up.
                        If iCnt > 3 Then bFailure = True
                    End If

                End While
                If bFailure Then
                    Output = False
                Else
                    Output = True
                End If
            Else
                Output = False
            End If
        Catch ex As Exception
            Output = False
            Logging.LogError("(cls_ModBus) Output : " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
        End Try
    End Function


    ''' <summary>
    ''' Writes VoltRange13 and VoltRange46 to holding registers 0 and 1 of unit 1; returns False
    ''' when the write fails or throws.
    ''' </summary>
    Public Function SetVoltRanges() As Boolean
        SetVoltRanges = False
        ' The array has three entries, but only the first two are sent.
        Dim iVRanges(2) As Short
        Try
            iVRanges(0) = m_Settings.VoltRange13
            iVRanges(1) = m_Settings.VoltRange46

            Dim error_code As Result
            error_code = MODBUS_OBJ.WriteMultipleRegisters(1, 0, 2, iVRanges)

            If error_code <> Result.NO_ERROR Then
                Throw New Exception("(cls_ModBus) SetVoltRanges WriteMultipleRegisters Error - " & error_code.ToString)
            End If
            ' Initialize reads the ranges back through CheckErrorsVolt right after this pause.
            Call Systime.Pause(100)
            Return True
        Catch ex As Exception
            Logging.LogError("(cls_ModBus) SetVoltRanges: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
        End Try
    End Function


    ''' <summary>
    ''' Any value other than 1, 2 or 3, including 0, maps to In Range.
    ''' </summary>
    Public Shared Function CheckVoltStatus(intStatus As Integer) As String
        CheckVoltStatus = String.Empty
        Try
            If intStatus = &H3 Then
                CheckVoltStatus = "Not Used"
            ElseIf intStatus = &H2 Then
                CheckVoltStatus = "Under Range"
            ElseIf intStatus = &H1 Then
                CheckVoltStatus = "Over Range"
            Else
                CheckVoltStatus = "In Range"
            End If
        Catch ex As Exception
            Logging.LogError("(cls_ModBus) VolStatus Error: " & ex.Message & "  Line#: " & Right(ex.StackTrace, 3), False)
        End Try
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
            m_blnInit = False
            If MODBUS_OBJ IsNot Nothing Then MODBUS_OBJ.Close()
            If MODBUS_OBJ IsNot Nothing Then MODBUS_OBJ.Dispose()
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region


End Class
