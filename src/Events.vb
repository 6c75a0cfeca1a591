''' <summary>
''' Declares callback signatures carrying a string, a typed message, or a connection flag.
''' </summary>
Friend Delegate Sub UpdateDialogDelegate(ByVal StrData As String)
Friend Delegate Sub ForwardMsg(ByVal Type As IOBoard2.IOBoardConstants.MsgType, ByVal StrData As String)
Friend Delegate Sub TCPInitEnable(ByVal Connected As Boolean)
