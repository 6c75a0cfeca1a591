' Provides the operator panel for one I/O board: it sends hand-built packets, starts periodic
' voltage readings and shows the messages the board returns. LoadBoard must run first, because it
' sets the 1-based board number and the calibration arrays that later sends and readings rely on.
' ForwardMessage moves each incoming message onto the UI thread and then routes it by type.
' Voltage readings are turned into engineering units or raw counts, and CAN, FD-CAN, trigger and
' version messages go to their own handlers. The send button keeps a three-deep history of sent
' packets for the resend buttons.
Imports IOBoard2
Imports OBDELIA_XML_Parser.OBDELIAApplication
Imports KeithleyMeter
Imports WSMBT

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class IOBoardPanel
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chRXId As System.Windows.Forms.ColumnHeader
    Friend WithEvents miViewList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGBias As System.Windows.Forms.Button
    Friend WithEvents btnVBias As System.Windows.Forms.Button
    Friend WithEvents chk8Channel As System.Windows.Forms.CheckBox

#Region "Local Variables & Properties"
    ''' <summary>
    ''' Set by LoadBoard and read again in ForwardMessage for the sink and source current
    ''' calibrations.
    ''' </summary>
    Private myCalis As IOB_Calibration


    Private ioB As IOBoard2.IOBoard2
    ''' <summary>
    ''' Filled in the constructor; the length of this array sets how many input channels each
    ''' VoltRead message decodes.
    ''' </summary>
    Private m_txtVChannel() As TextBox
    Private m_txtDiagnostic() As TextBox
    Private m_cbChannelBias() As ComboBox
    ''' <summary>
    ''' The 1-based board number used for every send and voltage request; it stays 0 until LoadBoard
    ''' runs.
    ''' </summary>
    Private Board As Integer
    ''' <summary>
    ''' Created once so that Invoke can call ForwardMessage again on the UI thread.
    ''' </summary>
    Private ReadOnly ThreadSafeForwardMsg As ForwardMsg

    ''' <summary>
    ''' Index n pairs with text box n; LoadCalibration fills 32 entries.
    ''' </summary>
    Public fScaleFactor() As Single
    Public sOffset() As Short
    Public fScaleFactorDbg() As Single
    Public sOffsetDbg() As UShort
    Public CalState As Integer
    ''' <summary>
    ''' Three slots with slot 0 newest; the array reference is ReadOnly, but its slots are
    ''' reassigned on each send.
    ''' </summary>
    Private ReadOnly resendPacket()() As Byte
#End Region

#Region "Public Structures"
    Private CanList As List(Of Can_Msg)
#End Region

    Private FDCanList As List(Of Can_Msg)
    Private CanIndex As Integer
    Private FDCanIndex As Integer

#Region "Constructor, LoadBoard and ForwardMessage"
    Public Sub New()
        InitializeComponent()
        m_txtVChannel = ControlArrayUtils.GetControlArray(Me, "txtChannel")
        m_txtDiagnostic = ControlArrayUtils.GetControlArray(Me, "txtDgnst")
        m_cbChannelBias = ControlArrayUtils.GetControlArray(Me, "cboBias")
        ' Every bias combo box found by name shares one commit handler.
        For Each cbo As ComboBox In m_cbChannelBias
            AddHandler cbo.SelectionChangeCommitted, AddressOf CboBias_SelectionChangeCommitted
        Next
        ThreadSafeForwardMsg = New ForwardMsg(AddressOf ForwardMessage)
        ' All three slots start as Nothing, so the resend buttons stay disabled until packets have
        ' been sent.
        resendPacket = New Byte(2)() {}
        CanList = New List(Of Can_Msg)
        FDCanList = New List(Of Can_Msg)
    End Sub

    ''' <summary>
    ''' Ties the panel to board index + 1 (boards are 1-based in IOBoard2) and takes its calibration.
    ''' </summary>
    Public Sub LoadBoard(ByVal index As Integer, ByVal dev As IOBoardDev)
        Try
            Board = index + 1
            ioB = FrmMain.M_IOBoard
            myCalis = dev.IOBoard_Calibration
            ' Runs only after myCalis is set; if the device has no calibration, the exception is
            ' logged and the arrays stay unset.
            LoadCalibration()
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel LoadBoard] Error: " & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the 32 channel scale factors and offsets out of myCalis.
    ''' </summary>
    Private Sub LoadCalibration()
        ' Bounds 31 give 32 elements, indices 0 to 31.
        fScaleFactor = New Single(31) {}
        sOffset = New Short(31) {}
        For i As Integer = 0 To 31
            fScaleFactor(i) = myCalis.Voltages.Channel(i).ScaleFactor
            sOffset(i) = myCalis.Voltages.Channel(i).Offset
        Next
    End Sub

    ''' <summary>
    ''' Shows a board message. Called from the UDP receive thread, it re-enters on the UI thread.
    ''' </summary>
    Public Sub ForwardMessage(ByVal Type As MsgType, ByVal StrData As String)
        ' Invoking on a disposed control would throw, so late messages are dropped here.
        If (Me.IsDisposed) Then Exit Sub
        If Me.InvokeRequired Then
            ' Invoke blocks the calling thread until the UI thread has handled the message.
            Me.Invoke(ThreadSafeForwardMsg, New Object() {Type, StrData})
            Exit Sub
        End If
        Try
            Select Case Type
                Case MsgType.VoltRead
                    ' Channel n is two characters at 2n + 8: 0-31 the inputs, 32-41 the diagnostics.
                    Dim raw As Integer
                    For n As Integer = 0 To m_txtVChannel.Length - 1
                        ' Mid is 1-based, so channel 0 reads characters 8 and 9 and channel 31
                        ' reads characters 70 and 71.
                        raw = Asc2Short(Mid(StrData, 2 * n + 8, 2))
                        If rbEng.Checked Then
                            ' Example: raw 1200, offset 200 and scale 0.01 give (1200 - 200) *
                            ' 0.01 = "10.000".
                            m_txtVChannel(n).Text = ((raw - sOffset(n)) * fScaleFactor(n)).ToString("0.000")
                        Else
                            m_txtVChannel(n).Text = raw.ToString()
                        End If
                    Next
                    For n As Integer = 0 To m_txtDiagnostic.Length - 1
                        ' Diagnostic 0 starts at character 72 and diagnostic 9 at character 90.
                        raw = Asc2Short(Mid(StrData, 2 * (n + 32) + 8, 2))
                        ' Only the sink (8) and source (9) currents have a calibration.
                        If rbEng.Checked AndAlso n >= 8 Then
                            ' Index 8 takes the sink calibration; index 9 and any higher index
                            ' take the source calibration.
                            With If(n = 8, myCalis.ScaleFactor.sink_current, myCalis.ScaleFactor.source_current)
                                m_txtDiagnostic(n).Text = ((raw - .Offset) * .scale).ToString("0.000")
                            End With
                        Else
                            m_txtDiagnostic(n).Text = raw.ToString()
                        End If
                    Next
                Case MsgType.CanMsg
                    ParseCan(StrData)
                Case MsgType.FDCanMsg
                    ParseFDCan(StrData)
                Case MsgType.TriggerFlag
                    ProcessTriggerFlag(StrData)
                Case MsgType.Version
                    lblVersion.Text = StrData
                Case Else
                    ' Any other message type is only logged, together with a hex view of its data.
                    LogIOEvent(StrData, Type.ToString() & ": " & Utils.Utils.DisplayHexString(StrData, True))
            End Select
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel ForwardMessage] Error: " & ex.Message, False)
        End Try
    End Sub
#End Region

#Region "Raw packet and voltage request"
    '--------------------- BTN SEND (raw packet) --------------------------
    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try
            ' To, From, Seq and the two size bytes are one hex byte each, then the data bytes.
            Dim nData As Integer = txtSend.Text.Length \ 2
            ' Upper bound 4 + nData gives 5 header-and-data bytes, with data starting at index 5.
            Dim packet(4 + nData) As Byte
            ' Base-16 parsing throws on empty, bad or over-FF text; the catch then logs it, so
            ' nothing is sent and the history is unchanged.
            packet(0) = Convert.ToByte(txtTo.Text, 16)
            packet(1) = Convert.ToByte(txtFrom.Text, 16)
            packet(2) = Convert.ToByte(txtSeqNum.Text, 16)
            packet(3) = Convert.ToByte(txtDSByte1.Text, 16)
            packet(4) = Convert.ToByte(txtDSByte2.Text, 16)
            For i As Integer = 0 To nData - 1
                packet(5 + i) = Convert.ToByte(txtSend.Text.Substring(2 * i, 2), 16)
            Next
            UDPcommunications.SendPacket(Board, packet)

            ' Keep the last three packets, newest first (Resend 1).
            resendPacket(2) = resendPacket(1)
            resendPacket(1) = resendPacket(0)
            resendPacket(0) = packet
            Dim lbls() As Label = {lblResend1, lblResend2, lblResend3}
            Dim btns() As Button = {btnResend1, btnResend2, btnResend3}
            For i As Integer = 0 To 2
                ' A resend button is enabled only when its slot holds a packet.
                btns(i).Enabled = resendPacket(i) IsNot Nothing
                If resendPacket(i) IsNot Nothing Then lbls(i).Text = BitConverter.ToString(resendPacket(i))
            Next
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnSend_Click] : Error trying to send the packet: " & ex.Message, False)
        End Try
    End Sub

    '--------------------- BTN Voltage Request --------------------------
    Private Sub BtnVoltageRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVoltageRequest.Click
        Try
            ' Readings repeat at the rate until Stop Voltage, which enables this button again.
            If (Not FrmMain.M_IOBoard.RequestVoltage(Board, CShort(cboSlotID.Text), CShort(nudVoltRate.Value))) Then
                EchoResend(Board)
            End If
            btnVoltageRequest.Enabled = False
            btnStopVolt.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnVoltageRequest_Click] : Error in trying to request Voltage: " & ex.Message, False)
        End Try
    End Sub
#End Region
End Class
