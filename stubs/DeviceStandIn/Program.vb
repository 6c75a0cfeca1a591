' Device stand-in: one console program that plays, on 127.0.0.1, the devices of the XML file that
' the program loads - the IO boards (BoardStandIn), the Modbus modules (ModbusStandIn) and the
' meter (MeterStandIn). These are plain stand-ins for hardware that isn't here.
' Usage: DeviceStandIn.exe [IOBoard.xml]
Imports OBDELIA_XML_Parser.OBDELIAApplication

Public Module Program

    Private m_Started As Boolean

    Public Function Main(ByVal args() As String) As Integer
        Dim strFile As String = If(args.Length > 0, args(0), "IOBoard.xml")
        If Not Start(strFile) Then
            Console.Error.WriteLine("Cannot read " & strFile)
            Return 1
        End If
        Console.WriteLine("Device stand-in running on 127.0.0.1 for " & strFile & "; Ctrl+C stops it.")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Return 0
    End Function

    ''' <summary>
    ''' Starts every device of the file once per process; a second call does nothing.
    ''' </summary>
    Public Function Start(ByVal strFile As String) As Boolean
        If m_Started Then Return True
        Dim app As New APPCode
        If Not New OBDELIA_XML_Parser.OBDELIA_XML_Parser().LoadFile(strFile, app) Then Return False
        BoardStandIn.Start(app.Devices.IOBoards)
        ModbusStandIn.Start(app.Devices.ModbusDevs)
        MeterStandIn.Start(app.Devices.KMeters)
        m_Started = True
        Return True
    End Function

End Module
