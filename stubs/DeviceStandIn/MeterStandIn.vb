' Meter stand-in: plays, on 127.0.0.1, the bench multimeter that the KeithleyMeter replacement
' (stubs/Libraries/KeithleyMeter.vb, whose header lists the commands) drives. A UdpClient on each
' meter's RemotePort answers every datagram with one reply from the meter's own state: a query its
' value, another command "OK", a bad one "ERROR" with its error queued for SYST:ERR?.
' Slots 1 and 2 each hold a 40-channel mux card with 4 airbag banks. Reading of channel cnn: DC volts
' nn/10, 4-wire ohms 100*nn, 2-wire ohms 100*nn + 0.5 (leads); above 1.2 * a fixed range it is the
' overflow 9.9E+37; NPLC 0.1/1/10 give 4/5/6 decimals. Airbag: volts = mA/1000 * bank ohms
' (2, 2.5, 3, 3.5), shunt 0.1 ohm. Relay counts grow as relays close: READ? closes each scanned
' channel, AB:CURR the SOURCE relay, AB:MEAS? its bank relay, AB:SHUN? the SHUNT relay.
Imports System.Net
Imports System.Net.Sockets
Imports OBDELIA_XML_Parser.OBDELIAApplication

Public Module MeterStandIn

    Private ReadOnly BankOhms() As Double = {2.0, 2.5, 3.0, 3.5}
    Private Const ShuntOhms As Double = 0.1

    Public Sub Start(ByVal devs As List(Of KMeterDev))
        For Each dev As KMeterDev In devs
            Try
                Dim m As New Meter With {.Port = dev.IP.RemotePort}
                Dim udp As New UdpClient(New IPEndPoint(System.Net.IPAddress.Loopback, dev.IP.RemotePort))
                Dim t As New Threading.Thread(Sub() Serve(udp, m)) With {.IsBackground = True}
                t.Start()
            Catch ex As SocketException
                Console.Error.WriteLine("Meter stand-in on port " & dev.IP.RemotePort & ": " & ex.Message)
            End Try
        Next
    End Sub

    Private Sub Serve(ByVal udp As UdpClient, ByVal m As Meter)
        Dim ep As New IPEndPoint(System.Net.IPAddress.Any, 0)
        Do
            Try
                Dim strCmd As String = Text.Encoding.ASCII.GetString(udp.Receive(ep)).Trim
                Dim data() As Byte = Text.Encoding.ASCII.GetBytes(m.Answer(strCmd))
                udp.Send(data, data.Length, ep)
            Catch ex As SocketException
                ' The program's port may be gone; keep serving.
            End Try
        Loop
    End Sub

    Private Class Meter
        Public Port As Integer
        Private ReadOnly Cards() As String = {"MUX40 40-channel multiplexer with 4 airbag banks", "MUX40 40-channel multiplexer with 4 airbag banks"}
        Private ReadOnly Errors As New Queue(Of String)
        Private ReadOnly Relays() As Dictionary(Of String, Integer) = {New Dictionary(Of String, Integer), New Dictionary(Of String, Integer)}
        Private Func As String = "VOLT:DC"
        Private NPLC As Double = 1
        Private Range As Double         ' 0 = AUTO
        Private Scan As New List(Of Integer)
        Private mA As Double

        Public Sub New()
            For nCard As Integer = 0 To 1
                For nn As Integer = 1 To 40
                    Relays(nCard).Add((100 * (nCard + 1) + nn).ToString, 0)
                Next
                For Each strRelay As String In {"B1", "B2", "B3", "B4", "SHUNT", "SOURCE"}
                    Relays(nCard).Add(strRelay, 0)
                Next
            Next
        End Sub

        Public Function Answer(ByVal strCmd As String) As String
            Dim nSpace As Integer = strCmd.IndexOf(" "c)
            Dim strHead As String = If(nSpace < 0, strCmd, strCmd.Substring(0, nSpace)).ToUpperInvariant
            Dim strArg As String = If(nSpace < 0, "", strCmd.Substring(nSpace + 1).Trim.ToUpperInvariant)
            Dim strParts() As String = strArg.Split(","c)
            Dim nCard As Integer
            Try
                ' Headers match only these exact short forms after upper-casing, so a long form
                ' such as SENSe:FUNCtion, or a leading colon, gives -113 here, unlike SCPI
                ' instruments, which take long and short forms alike.
                Select Case strHead
                    Case "*IDN?" : Return "GENERIC,DMM STAND-IN,SN" & Port & ",1.0"
                    Case "*OPT?" : Return String.Join(",", Cards)
                    Case "*RST"
                        Func = "VOLT:DC" : NPLC = 1 : Range = 0 : Scan.Clear() : mA = 0
                    Case "*CLS" : Errors.Clear()
                    Case "SYST:ERR?" : Return If(Errors.Count > 0, Errors.Dequeue(), "0,""No error""")
                    Case "ROUT:OPEN:ALL" : CardIndex(strArg)
                    Case "SENS:FUNC"
                        strArg = strArg.Trim("'"c, """"c)
                        If strArg <> "VOLT:DC" AndAlso strArg <> "RES" AndAlso strArg <> "FRES" Then Fail("-224,""Illegal parameter value""")
                        Func = strArg
                    Case "SENS:VOLT:NPLC", "SENS:RES:NPLC", "SENS:FRES:NPLC"
                        NPLC = Number(strArg, 0.01, 100)
                    Case "SENS:VOLT:RANG", "SENS:RES:RANG", "SENS:FRES:RANG"
                        Range = If(strArg = "AUTO", 0, Number(strArg, 0.1, 1000000000.0))
                    Case "SENS:VOLT:AZER", "SENS:RES:AZER", "SENS:FRES:AZER"
                        ' Only ON and OFF pass here and 1 or 0 gives -224, unlike SCPI, where a
                        ' boolean parameter also takes 1 and 0.
                        If strArg <> "ON" AndAlso strArg <> "OFF" Then Fail("-224,""Illegal parameter value""")
                    Case "ROUT:SCAN" : Scan = Channels(strArg)
                    Case "READ?"
                        If Scan.Count = 0 Then Fail("-221,""Settings conflict""")
                        Return String.Join(",", Scan.Select(Function(ch) Reading(ch)))
                    Case "DIAG:REL:CYCL?"
                        Return String.Join(",", Relays(CardIndex(strArg)).Select(Function(kv) kv.Key & "," & kv.Value))
                    Case "AB:RST" : AirbagCard(strArg) : mA = 0
                    Case "AB:CURR"
                        nCard = AirbagCard(strParts(0))
                        mA = Number(strParts(1), 0, 50)
                        Relays(nCard)("SOURCE") += 1
                    Case "AB:MEAS?"
                        nCard = AirbagCard(strParts(0))
                        Dim nBank As Integer = CInt(Number(strParts(1), 1, 4))
                        Relays(nCard)("B" & nBank) += 1
                        Return Format(mA / 1000 * BankOhms(nBank - 1), 6)
                    Case "AB:SHUN?"
                        Relays(AirbagCard(strArg))("SHUNT") += 1
                        Return Format(mA / 1000 * ShuntOhms, 6)
                    Case Else : Fail("-113,""Undefined header""")
                End Select
                Return "OK"
            Catch ex As ApplicationException
                Errors.Enqueue(ex.Message)
            Catch ex As Exception
                Errors.Enqueue("-102,""Syntax error""")
            End Try
            Return "ERROR"
        End Function

        Private Sub Fail(ByVal strError As String)
            Throw New ApplicationException(strError)
        End Sub

        Private Function Number(ByVal strArg As String, ByVal dMin As Double, ByVal dMax As Double) As Double
            Dim dValue As Double = Double.Parse(strArg, Globalization.CultureInfo.InvariantCulture)
            If dValue < dMin OrElse dValue > dMax Then Fail("-222,""Data out of range""")
            Return dValue
        End Function

        ' Slot "1", "2" or "(@1)" to the index of its card.
        Private Function CardIndex(ByVal strArg As String) As Integer
            Return CInt(Number(strArg.Trim("("c, "@"c, ")"c, " "c), 1, Cards.Length)) - 1
        End Function

        Private Function AirbagCard(ByVal strArg As String) As Integer
            Return CardIndex(strArg)
        End Function

        ' "(@101,105:110)" to its channels, all on mux cards.
        Private Function Channels(ByVal strArg As String) As List(Of Integer)
            Dim lstChannels As New List(Of Integer)
            For Each strItem As String In strArg.Trim("("c, "@"c, ")"c, " "c).Split(","c)
                Dim strEnds() As String = strItem.Split(":"c)
                Dim nLow As Integer = Integer.Parse(strEnds(0)), nHigh As Integer = Integer.Parse(strEnds(strEnds.Length - 1))
                If strEnds.Length > 2 OrElse nLow > nHigh OrElse nLow \ 100 <> nHigh \ 100 OrElse nLow \ 100 < 1 OrElse nLow \ 100 > Cards.Length OrElse nLow Mod 100 < 1 OrElse nHigh Mod 100 > 40 Then Fail("-222,""Data out of range""")
                For nCh As Integer = nLow To nHigh
                    lstChannels.Add(nCh)
                Next
            Next
            Return lstChannels
        End Function

        ' Closes the channel's relay and reads it.
        Private Function Reading(ByVal nCh As Integer) As String
            Dim nn As Integer = nCh Mod 100
            Dim dValue As Double = If(Func = "VOLT:DC", nn / 10, If(Func = "RES", 100 * nn + 0.5, 100 * nn))
            Relays(nCh \ 100 - 1)(nCh.ToString) += 1
            If Range > 0 AndAlso dValue > Range * 1.2 Then dValue = 9.9E+37
            Return Format(dValue, If(NPLC < 1, 4, If(NPLC > 1, 6, 5)))
        End Function

        Private Function Format(ByVal dValue As Double, ByVal nDecimals As Integer) As String
            Return dValue.ToString("E" & nDecimals, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

End Module
