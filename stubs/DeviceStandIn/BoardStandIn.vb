' SKELETON - to be replaced.
Imports OBDELIA_XML_Parser.OBDELIAApplication

Public Module BoardStandIn
    Public Sub Start(ByVal devs As List(Of IOBoardDev))
    End Sub
End Module
