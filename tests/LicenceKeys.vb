Imports Microsoft.Win32

''' <summary>The HKCU keys that ConnectToSW and the licence check write, removed after each test.</summary>
Friend Module LicenceKeys
    Public Const StateKey As String = "Software\CKIT\" & PROGRAM_ID

    Public Sub Remove()
        Registry.CurrentUser.DeleteSubKeyTree(StateKey, False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\BTINFOX\" & PROGRAM_ID, False)
    End Sub
End Module
