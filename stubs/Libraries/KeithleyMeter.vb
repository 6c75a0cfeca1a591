' Replaces the commercial KeithleyMeter library: drives a bench multimeter (a 40-channel mux card
' and a 4-bank airbag card in its two slots) with text commands over UDP, one command a datagram,
' from LocalPort to IP:RemotePort. Every command gets one reply datagram - a query its value, any
' other command "OK", a refused command "ERROR" (its error queued for SYST:ERR?) - waited for at
' most the time-out given to Init. Each reply is raised as EventMsgIn; when verbose each exchange
' is raised as DebugMsg ("TX: ..."/"RX: ..."); every exchange is logged to KMeter_Log.txt in the
' log folder. Commands (c = card slot 1 or 2; channel cnn, nn 01-40; list e.g. (@101,105:110)):
'   *IDN?                 identity                   *OPT?      cards of slot 1 and 2: "card1,card2"
'   *RST                  reset the settings         *CLS       clear the error queue
'   SYST:ERR?             pop one error, or 0,"No error"
'   ROUT:OPEN:ALL (@c)    open every relay of card c
'   SENS:FUNC 'VOLT:DC' | 'RES' | 'FRES'             (2-wire / 4-wire ohms)
'   SENS:<f>:NPLC 0.1|1|10   SENS:<f>:RANG AUTO|value   SENS:<f>:AZER ON|OFF   (<f> VOLT, RES, FRES)
'   ROUT:SCAN (@list)     set the scan list          READ?      scan it: readings, comma separated
'   DIAG:REL:CYCL? (@c)   relay close counts of card c: "relay,count,relay,count,..."
'   AB:RST c              reset airbag card c        AB:CURR c,mA   set its bank current source
'   AB:MEAS? c,b          volts across bank b (1-4)  AB:SHUN? c     volts across its shunt
Imports System.Net
Imports System.Net.Sockets

Namespace KeithleyMeter

    Public Class KeithleyMeter
        Public Event DebugMsg(ByVal strMsg As String)
        Public Event EventMsgIn(ByVal strMsg As String)

        Public strDCVoltRange() As String = {"AUTO", "100mV", "1V", "10V", "100V", "1000V"}
        Public strResRange() As String = {"AUTO", "10", "100", "1k", "10k", "100k", "1M", "10M", "100M"}
        ' The values sent for the range entries above and for the NPLC choices FAST, MEDIUM, SLOW.
        Private ReadOnly m_DCVoltVal() As String = {"AUTO", "0.1", "1", "10", "100", "1000"}
        Private ReadOnly m_ResVal() As String = {"AUTO", "10", "100", "1E3", "1E4", "1E5", "1E6", "1E7", "1E8"}
        Private ReadOnly m_NPLCVal() As String = {"0.1", "1", "10"}

        Private m_Udp As UdpClient
        Private m_Remote As IPEndPoint
        Private m_strLogFile As String
        Private m_Verbose As Boolean
        Private m_nChannels As Integer
        Private m_strCards() As String = {"", ""}

        ''' <summary>
        ''' Opens the local port and asks the meter's identity; False when it doesn't answer in time.
        ''' </summary>
        Public Function Init(ByVal strIP As String, ByVal LocalPort As Integer, ByVal RemotePort As Integer, ByVal strLogFolder As String, ByVal blnVerbose As Boolean, ByVal Timeout As Integer) As Boolean
            Try
                m_Verbose = blnVerbose
                m_strLogFile = IO.Path.Combine(strLogFolder, "KMeter_Log.txt")
                m_Remote = New IPEndPoint(IPAddress.Parse(strIP), RemotePort)
                m_Udp = New UdpClient(LocalPort)
                m_Udp.Client.ReceiveTimeout = Timeout
                If Query("*IDN?") IsNot Nothing Then Return True
            Catch ex As Exception
                LogMsg("Init: " & ex.Message)
            End Try
            Close()
            Return False
        End Function

        Public Function SetupMeter() As Boolean
            Dim strCards As String
            If Not (Command("*RST") AndAlso Command("*CLS")) Then Return False
            strCards = Query("*OPT?")
            If strCards Is Nothing Then Return False
            m_strCards = (strCards & ",").Split(","c)
            Return True
        End Function

        Public Sub Close()
            If m_Udp IsNot Nothing Then m_Udp.Close()
            m_Udp = Nothing
        End Sub

        Public Function ClearMUXCard(ByVal Card As Integer) As Boolean
            Return Command("ROUT:OPEN:ALL (@" & Card & ")")
        End Function

        ''' <summary>
        ''' Checks a scan list like "101,102,105:110" (cnn: card 1 or 2, channel 01-40; a range on one
        ''' card, low to high) and counts its channels; strError names the first bad item.
        ''' </summary>
        Public Function CheckChannel(ByVal strScanList As String, ByRef nChannels As Integer, ByRef strError As String) As Boolean
            Dim strEnds() As String
            Dim nLow, nHigh As Integer
            nChannels = 0
            strError = ""
            If strScanList Is Nothing OrElse strScanList.Trim = "" Then strError = "Scan list is empty" : Return False
            For Each strItem As String In strScanList.Split(","c)
                strEnds = strItem.Split(":"c)
                If strItem.Trim = "" Then
                    strError = "Empty item in scan list '" & strScanList & "'"
                ElseIf strEnds.Length > 2 Then
                    strError = "Range '" & strItem.Trim & "' has more than one colon"
                Else
                    strError = ChannelError(strEnds(0), nLow)
                    If strError = "" Then strError = ChannelError(strEnds(strEnds.Length - 1), nHigh)
                    If strError = "" AndAlso nLow \ 100 <> nHigh \ 100 Then strError = "Range '" & strItem.Trim & "' spans two cards"
                    If strError = "" AndAlso nLow > nHigh Then strError = "Range '" & strItem.Trim & "' is reversed"
                End If
                If strError <> "" Then nChannels = 0 : Return False
                nChannels += nHigh - nLow + 1
            Next
            Return True
        End Function

        ' Returns "" for a valid channel cnn, else the error text naming it.
        Private Function ChannelError(ByVal strCh As String, ByRef nCh As Integer) As String
            strCh = strCh.Trim
            If strCh = "" Then Return "Empty channel in a range of the scan list"
            If strCh.Length <> 3 OrElse Not Integer.TryParse(strCh, Globalization.NumberStyles.None, Nothing, nCh) Then Return "Channel '" & strCh & "' is not a 3-digit number"
            If nCh \ 100 < 1 OrElse nCh \ 100 > 2 Then Return "Channel '" & strCh & "': card must be 1 or 2"
            If nCh Mod 100 < 1 OrElse nCh Mod 100 > 40 Then Return "Channel '" & strCh & "': channel must be 01 to 40"
            Return ""
        End Function

        ''' <summary>
        ''' Sets the function (0 DC volts, 4 two-wire, 5 four-wire ohms), NPLC (index FAST/MEDIUM/SLOW),
        ''' range (index into strDCVoltRange or strResRange), auto-zero and the scan list.
        ''' </summary>
        Public Function ConfigureMuxChannels(ByVal nFunction As Integer, ByVal strScanList As String, ByVal nChannels As Integer, ByVal nNPLC As Integer, ByVal nRange As Integer, ByVal blnAutoZero As Boolean) As Boolean
            Dim strFunc As String
            Dim strRange() As String
            Select Case nFunction
                Case 0 : strFunc = "VOLT" : strRange = m_DCVoltVal
                Case 4 : strFunc = "RES" : strRange = m_ResVal
                Case 5 : strFunc = "FRES" : strRange = m_ResVal
                Case Else : Return False
            End Select
            m_nChannels = 0
            If Not (Command("SENS:FUNC '" & If(nFunction = 0, "VOLT:DC", strFunc) & "'") AndAlso
                    Command("SENS:" & strFunc & ":NPLC " & m_NPLCVal(If(nNPLC < 0 OrElse nNPLC > 2, 1, nNPLC))) AndAlso
                    Command("SENS:" & strFunc & ":RANG " & strRange(If(nRange < 0 OrElse nRange >= strRange.Length, 0, nRange))) AndAlso
                    Command("SENS:" & strFunc & ":AZER " & If(blnAutoZero, "ON", "OFF")) AndAlso
                    Command("ROUT:SCAN (@" & strScanList.Replace(" ", "") & ")")) Then Return False
            m_nChannels = nChannels
            Return True
        End Function

        ''' <summary>
        ''' Scans the configured channels; strReading gets the readings, comma separated. False when
        ''' the meter refuses or the count differs from the configured channel count.
        ''' </summary>
        Public Function GetReading(ByRef strReading As String) As Boolean
            Dim strReply As String = Query("READ?")
            strReading = If(strReply, "No reply")
            Return strReply IsNot Nothing AndAlso strReply <> "ERROR" AndAlso strReply.Split(","c).Length = m_nChannels
        End Function

        Public Function ClearABCard(ByVal strCard As String) As Boolean
            Return Command("AB:RST " & strCard)
        End Function

        Public Function ConfigureABBank(ByVal strCard As String, ByVal mAmps As Decimal) As Boolean
            Return Command("AB:CURR " & strCard & "," & mAmps.ToString(Globalization.CultureInfo.InvariantCulture))
        End Function

        ''' <summary>
        ''' Reads the volts across a bank of the airbag card, or across its shunt when blnShunt.
        ''' bIsM33 tells whether the card (as *OPT? named it) is the M33 kind; blnClose opens the
        ''' card's relays after the reading.
        ''' </summary>
        Public Function GetABReading(ByVal strCard As String, ByVal strBank As String, ByRef strReading As String, ByRef bIsM33 As Boolean, ByVal blnShunt As Boolean, ByVal blnClose As Boolean) As Boolean
            Dim nCard As Integer
            Dim strReply As String = Query(If(blnShunt, "AB:SHUN? " & strCard, "AB:MEAS? " & strCard & "," & strBank))
            If Integer.TryParse(strCard, nCard) AndAlso nCard >= 1 AndAlso nCard <= m_strCards.Length Then bIsM33 = m_strCards(nCard - 1).Contains("M33")
            If blnClose Then Command("ROUT:OPEN:ALL (@" & strCard & ")")
            If strReply Is Nothing OrElse strReply = "ERROR" Then Return False
            strReading = strReply
            Return True
        End Function

        Public Function GetMeterInfo(ByRef strMeter As String, ByRef strCard1 As String, ByRef strCard2 As String) As Boolean
            Dim strIDN As String = Query("*IDN?")
            Dim strOpt As String = Query("*OPT?")
            If strIDN Is Nothing OrElse strOpt Is Nothing Then Return False
            strMeter = strIDN
            m_strCards = (strOpt & ",").Split(","c)
            strCard1 = m_strCards(0)
            strCard2 = m_strCards(1)
            Return True
        End Function

        ''' <summary>
        ''' Reads up to nTries errors from the meter's queue. True when none is queued; strError gets
        ''' the errors read, or the meter's no-error answer.
        ''' </summary>
        Public Function ErrorCheck(ByRef strError As String, ByVal nTries As Integer) As Boolean
            Dim strReply As String
            Dim lstErrors As New List(Of String)
            For nTry As Integer = 1 To Math.Max(nTries, 1)
                strReply = Query("SYST:ERR?")
                If strReply Is Nothing Then strError = "No reply" : Return False
                If strReply.StartsWith("0,") Then
                    If lstErrors.Count = 0 Then strError = strReply
                    Exit For
                End If
                lstErrors.Add(strReply)
            Next
            If lstErrors.Count = 0 Then Return True
            strError = String.Join("; ", lstErrors)
            Return False
        End Function

        Public Function ResetMeter() As Boolean
            m_nChannels = 0
            Return Command("*RST")
        End Function

        ''' <summary>
        ''' Fills RelayText and RelayCount with each relay of the card and how often it has closed.
        ''' </summary>
        Public Function GetRelayCount(ByVal Card As Integer, ByRef RelayText() As String, ByRef RelayCount() As String) As Boolean
            Dim strReply As String = Query("DIAG:REL:CYCL? (@" & Card & ")")
            If strReply Is Nothing OrElse strReply = "ERROR" Then Return False
            Dim strParts() As String = strReply.Split(","c)
            Dim nPairs As Integer = strParts.Length \ 2
            ReDim RelayText(nPairs - 1)
            ReDim RelayCount(nPairs - 1)
            For nIndex As Integer = 0 To nPairs - 1
                RelayText(nIndex) = strParts(2 * nIndex)
                RelayCount(nIndex) = strParts(2 * nIndex + 1)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Sends a raw text; its reply is raised as EventMsgIn. False when none comes in time.
        ''' </summary>
        Public Function SendMsg(ByVal strMsg As String) As Boolean
            Return Query(strMsg.Trim) IsNot Nothing
        End Function

        ' Sends a command that answers "OK".
        Private Function Command(ByVal strCmd As String) As Boolean
            Return Query(strCmd) = "OK"
        End Function

        ' Sends one command and returns its reply, or Nothing when none comes within the time-out.
        Private Function Query(ByVal strCmd As String) As String
            Dim strReply As String
            Dim ep As IPEndPoint = Nothing
            Try
                ' Late replies to earlier commands are dropped so they aren't taken for this one's.
                While m_Udp.Available > 0
                    m_Udp.Receive(ep)
                End While
                LogMsg("TX: " & strCmd)
                Dim data() As Byte = Text.Encoding.ASCII.GetBytes(strCmd)
                m_Udp.Send(data, data.Length, m_Remote)
                strReply = Text.Encoding.ASCII.GetString(m_Udp.Receive(ep)).Trim
            Catch ex As Exception
                LogMsg("RX: no reply (" & ex.Message & ")")
                Return Nothing
            End Try
            LogMsg("RX: " & strReply)
            RaiseEvent EventMsgIn(strReply)
            Return strReply
        End Function

        Private Sub LogMsg(ByVal strMsg As String)
            If m_Verbose Then RaiseEvent DebugMsg(strMsg)
            Try
                IO.File.AppendAllText(m_strLogFile, Now.ToString("yyyy-MM-dd HH:mm:ss.fff ") & strMsg & Environment.NewLine)
            Catch
            End Try
        End Sub
    End Class

End Namespace
