' Keeps the XML and CAL file paths in module globals and persists them under the application's
' subkey of HKEY_LOCAL_MACHINE\SOFTWARE, creating the subkey on first use. Only the XML path is
' shown on, and taken back from, the main form's file name box.
Imports Microsoft.Win32

Module clsRegistry
    Const App_Name As String = "OBDELIA Packet Debugger"
    Public g_XMLStr As String
    Public g_CALFile As String
    Sub LoadRegistryData()

        Dim regKey As RegistryKey
        ' Get registry key in HKEY_LOCAL_MACHINE
        regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)

        regKey = regKey.OpenSubKey(App_Name, True)
        If regKey Is Nothing Then
            regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
            regKey.CreateSubKey(App_Name)
            regKey = regKey.OpenSubKey(App_Name, True)
        End If

        ' When a value is missing, both paths default to IOBoard.xml in the current directory.
        g_XMLStr = regKey.GetValue("XML Path", System.IO.Directory.GetCurrentDirectory() & "\IOBoard.xml")
        g_CALFile = regKey.GetValue("CAL Path", System.IO.Directory.GetCurrentDirectory() & "\IOBoard.xml")

        LoadValues()

    End Sub


    Sub SaveRegistry()
        ' Runs first, so the text box contents are what get saved.
        SaveValues()

        Dim regKey As RegistryKey
        ' Get registry key in HKEY_LOCAL_MACHINE
        regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)

        regKey = regKey.OpenSubKey(App_Name, True)
        If regKey Is Nothing Then
            regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
            regKey.CreateSubKey(App_Name)
            regKey = regKey.OpenSubKey(App_Name, True)
        End If
        regKey.SetValue("XML Path", g_XMLStr)
        regKey.SetValue("CAL Path", g_CALFile)
    End Sub


    Sub LoadValues()
        FrmMain.txtFileName.Text = g_XMLStr
    End Sub

    Sub SaveValues()
        g_XMLStr = FrmMain.txtFileName.Text
    End Sub


End Module
