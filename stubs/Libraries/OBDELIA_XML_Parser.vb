' Replacement of the outside library OBDELIA_XML_Parser, which no registry serves: the classes of
' the device configuration that the program reads, and a parser that loads and writes it as XML.
'
' File layout (attribute values in the invariant culture):
'   <APPCode>
'     <Devices IOBoardOn COMMode EchoMode ALMode Modbus_ON KMeterON>
'       <IOBoard>
'         <IP IP1 IP2 IP3 IP4 LocalPort RemotePort />
'         <Calibration>                                  (optional: scale 1, offset 0)
'           <SinkCurrent scale Offset /> <SourceCurrent scale Offset />
'           <Channel Index ScaleFactor Offset />        (Index 0 to 31)
'         </Calibration>
'       </IOBoard>
'       <ModbusDev isMicroVolt isVolt VoltRange13 VoltRange46> <IP ... /> </ModbusDev>
'       <KMeter> <IP ... /> </KMeter>
'     </Devices>
'   </APPCode>
Imports System.Globalization
Imports System.IO
Imports System.Xml.Linq
Imports OBDELIA_XML_Parser.OBDELIAApplication

Namespace OBDELIA_XML_Parser

    Public Class OBDELIA_XML_Parser

        Private m_LogFile As String

        ''' <summary>
        ''' Errors of LoadFile and WriteFile go to XMLParser_Log.txt in this folder.
        ''' </summary>
        Public Sub InitLog(ByVal strFolder As String)
            m_LogFile = Path.Combine(strFolder, "XMLParser_Log.txt")
        End Sub

        ''' <summary>
        ''' Reads the file into myApp. A file that can't be read leaves myApp as it was and gives False.
        ''' </summary>
        Public Function LoadFile(ByVal strPath As String, ByVal myApp As APPCode) As Boolean
            Try
                Dim xDevices As XElement = XDocument.Load(strPath).Root.Element("Devices")
                Dim devs As New APPDevices
                devs.IOBoardOn = ReadBool(xDevices, "IOBoardOn")
                devs.COMMode = ReadInt(xDevices, "COMMode")
                devs.EchoMode = ReadBool(xDevices, "EchoMode")
                devs.ALMode = ReadBool(xDevices, "ALMode")
                devs.Modbus_ON = ReadBool(xDevices, "Modbus_ON")
                devs.KMeterON = ReadBool(xDevices, "KMeterON")

                For Each xBoard As XElement In xDevices.Elements("IOBoard")
                    Dim board As New IOBoardDev
                    board.pIOBoardCOMNode.IP = ReadIP(xBoard)
                    Dim xCal As XElement = xBoard.Element("Calibration")
                    If xCal IsNot Nothing Then
                        With board.IOBoard_Calibration
                            ReadCurrent(xCal.Element("SinkCurrent"), .ScaleFactor.sink_current)
                            ReadCurrent(xCal.Element("SourceCurrent"), .ScaleFactor.source_current)
                            For Each xChan As XElement In xCal.Elements("Channel")
                                With .Voltages.Channel(ReadInt(xChan, "Index"))
                                    .ScaleFactor = ReadSingle(xChan, "ScaleFactor")
                                    .Offset = CShort(ReadInt(xChan, "Offset"))
                                End With
                            Next
                        End With
                    End If
                    devs.IOBoards.Add(board)
                Next

                For Each xDev As XElement In xDevices.Elements("ModbusDev")
                    Dim dev As New ModbusDev
                    dev.IP = ReadIP(xDev)
                    dev.isMicroVolt = ReadBool(xDev, "isMicroVolt")
                    dev.isVolt = ReadBool(xDev, "isVolt")
                    dev.VoltRange13 = ReadInt(xDev, "VoltRange13")
                    dev.VoltRange46 = ReadInt(xDev, "VoltRange46")
                    devs.ModbusDevs.Add(dev)
                Next

                For Each xMeter As XElement In xDevices.Elements("KMeter")
                    devs.KMeters.Add(New KMeterDev With {.IP = ReadIP(xMeter)})
                Next

                myApp.Devices = devs
                Return True
            Catch ex As Exception
                LogError("LoadFile " & strPath & ": " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes myApp in the layout that LoadFile reads, calibration included.
        ''' </summary>
        Public Sub WriteFile(ByVal strPath As String, ByVal myApp As APPCode)
            Try
                With myApp.Devices
                    Dim xDevices As New XElement("Devices",
                        New XAttribute("IOBoardOn", .IOBoardOn), New XAttribute("COMMode", .COMMode),
                        New XAttribute("EchoMode", .EchoMode), New XAttribute("ALMode", .ALMode),
                        New XAttribute("Modbus_ON", .Modbus_ON), New XAttribute("KMeterON", .KMeterON))

                    For Each board As IOBoardDev In .IOBoards
                        Dim cal As IOB_Calibration = board.IOBoard_Calibration
                        Dim xCal As New XElement("Calibration",
                            WriteCurrent("SinkCurrent", cal.ScaleFactor.sink_current),
                            WriteCurrent("SourceCurrent", cal.ScaleFactor.source_current))
                        For i As Integer = 0 To cal.Voltages.Channel.Length - 1
                            xCal.Add(New XElement("Channel", New XAttribute("Index", i),
                                New XAttribute("ScaleFactor", cal.Voltages.Channel(i).ScaleFactor.ToString("R", CultureInfo.InvariantCulture)),
                                New XAttribute("Offset", cal.Voltages.Channel(i).Offset)))
                        Next
                        xDevices.Add(New XElement("IOBoard", WriteIP(board.pIOBoardCOMNode.IP), xCal))
                    Next

                    For Each dev As ModbusDev In .ModbusDevs
                        xDevices.Add(New XElement("ModbusDev",
                            New XAttribute("isMicroVolt", dev.isMicroVolt), New XAttribute("isVolt", dev.isVolt),
                            New XAttribute("VoltRange13", dev.VoltRange13), New XAttribute("VoltRange46", dev.VoltRange46),
                            WriteIP(dev.IP)))
                    Next

                    For Each meter As KMeterDev In .KMeters
                        xDevices.Add(New XElement("KMeter", WriteIP(meter.IP)))
                    Next

                    Dim xDoc As New XDocument(New XElement("APPCode", xDevices))
                    xDoc.Save(strPath)
                End With
            Catch ex As Exception
                LogError("WriteFile " & strPath & ": " & ex.Message)
                Throw
            End Try
        End Sub

        Private Sub LogError(ByVal strMsg As String)
            If m_LogFile Is Nothing Then Exit Sub
            Try
                File.AppendAllText(m_LogFile, Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & vbTab & strMsg & vbCrLf)
            Catch
            End Try
        End Sub

        Private Shared Function ReadIP(ByVal xParent As XElement) As IPAddress
            Dim xIP As XElement = xParent.Element("IP")
            Return New IPAddress With {.IP1 = ReadInt(xIP, "IP1"), .IP2 = ReadInt(xIP, "IP2"), .IP3 = ReadInt(xIP, "IP3"),
                                       .IP4 = ReadInt(xIP, "IP4"), .LocalPort = ReadInt(xIP, "LocalPort"), .RemotePort = ReadInt(xIP, "RemotePort")}
        End Function

        Private Shared Function WriteIP(ByVal ip As IPAddress) As XElement
            Return New XElement("IP", New XAttribute("IP1", ip.IP1), New XAttribute("IP2", ip.IP2), New XAttribute("IP3", ip.IP3),
                                New XAttribute("IP4", ip.IP4), New XAttribute("LocalPort", ip.LocalPort), New XAttribute("RemotePort", ip.RemotePort))
        End Function

        Private Shared Sub ReadCurrent(ByVal xCurrent As XElement, ByVal current As CurrentCalibration)
            If xCurrent Is Nothing Then Exit Sub
            current.scale = ReadSingle(xCurrent, "scale")
            current.Offset = ReadSingle(xCurrent, "Offset")
        End Sub

        Private Shared Function WriteCurrent(ByVal strName As String, ByVal current As CurrentCalibration) As XElement
            Return New XElement(strName, New XAttribute("scale", current.scale.ToString("R", CultureInfo.InvariantCulture)),
                                New XAttribute("Offset", current.Offset.ToString("R", CultureInfo.InvariantCulture)))
        End Function

        Private Shared Function ReadBool(ByVal xNode As XElement, ByVal strName As String) As Boolean
            Dim xAttr As XAttribute = xNode.Attribute(strName)
            Return xAttr IsNot Nothing AndAlso Boolean.Parse(xAttr.Value)
        End Function

        Private Shared Function ReadInt(ByVal xNode As XElement, ByVal strName As String) As Integer
            Return Integer.Parse(xNode.Attribute(strName).Value, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ReadSingle(ByVal xNode As XElement, ByVal strName As String) As Single
            Return Single.Parse(xNode.Attribute(strName).Value, CultureInfo.InvariantCulture)
        End Function

    End Class

    Namespace OBDELIAApplication

        Public Class APPCode
            Public Enum BoardTypeEnum
                IOBoard
                ModBus
                KMeter
            End Enum

            Public Devices As New APPDevices
        End Class

        Public Class APPDevices
            Public IOBoardOn As Boolean
            ''' <summary>
            ''' The IO boards' link mode handed to IOBoard2.Init: 0 is UDP.
            ''' </summary>
            Public COMMode As Integer
            Public EchoMode As Boolean
            Public ALMode As Boolean
            Public IOBoards As New List(Of IOBoardDev)
            Public Modbus_ON As Boolean
            Public ModbusDevs As New List(Of ModbusDev)
            Public KMeterON As Boolean
            Public KMeters As New List(Of KMeterDev)
        End Class

        ''' <summary>
        ''' An IPv4 address, one number a part (IP1 to IP4), and its ports.
        ''' </summary>
        Public Class IPAddress
            Public IP1 As Integer
            Public IP2 As Integer
            Public IP3 As Integer
            Public IP4 As Integer
            Public LocalPort As Integer
            Public RemotePort As Integer
        End Class

        Public Class IOBoardCOMNode
            Public IP As New IPAddress
        End Class

        Public Class IOBoardDev
            Public pIOBoardCOMNode As New IOBoardCOMNode
            Public IOBoard_Calibration As New IOB_Calibration
        End Class

        Public Class ModbusDev
            Public IP As New IPAddress
            Public isMicroVolt As Boolean
            Public isVolt As Boolean
            Public VoltRange13 As Integer
            Public VoltRange46 As Integer
        End Class

        Public Class KMeterDev
            Public IP As New IPAddress
        End Class

        ''' <summary>
        ''' An IO board's calibration: engineering value = (raw - Offset) * scale, for each of the 32
        ''' voltage channels and for the sink and source currents.
        ''' </summary>
        Public Class IOB_Calibration
            Public ScaleFactor As New CurrentScaleFactors
            Public Voltages As New VoltageCalibration
        End Class

        Public Class CurrentScaleFactors
            Public sink_current As New CurrentCalibration
            Public source_current As New CurrentCalibration
        End Class

        Public Class CurrentCalibration
            Public scale As Single = 1
            Public Offset As Single
        End Class

        Public Class VoltageCalibration
            Public Channel() As ChannelCalibration = Enumerable.Range(0, 32).Select(Function(i) New ChannelCalibration).ToArray()
        End Class

        Public Class ChannelCalibration
            Public ScaleFactor As Single = 1
            Public Offset As Short
        End Class

    End Namespace

End Namespace
