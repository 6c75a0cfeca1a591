' TEMPORARY - helper B replaces this file with the real LoadBoard/ForwardMessage.
Partial Public Class IOBoardPanel
    Public Sub LoadBoard(ByVal index As Integer, ByVal dev As OBDELIA_XML_Parser.OBDELIAApplication.IOBoardDev)
    End Sub
    Public Sub ForwardMessage(ByVal Type As IOBoard2.IOBoardConstants.MsgType, ByVal StrData As String)
    End Sub
End Class
