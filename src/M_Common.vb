' Holds the shared SolidWorks application reference and Win32 declarations for INI profile files
' and top-level windows. ActivateWindow combines FindWindow with SetForegroundWindow, and GetIni
' wraps GetPrivateProfileString into a plain string result.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks

Module M_Common
    ''' <summary>
    ''' Set in ConnectToSW to the same object as the add-in's own field, so module code can reach
    ''' SolidWorks without the add-in instance.
    ''' </summary>
    Public swApplication As SldWorks

    <DllImport("KERNEL32.DLL", EntryPoint:="WritePrivateProfileString")>
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
    End Function
    Public Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Int32
    Public Declare Function GetNextWindow Lib "user32" Alias "GetWindow" (ByVal hwnd As Long, ByVal wFlag As Long) As Long
    Public Declare Function CloseWindow Lib "USER32" (ByVal hWnd As Long) As Long


    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto)>
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    End Function
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileInt", CharSet:=CharSet.Auto)>
    Public Function GetPrivateProfileInt(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Int32, ByVal lpFileName As String) As Int32
    End Function
    <DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto)>
    Public Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Matches the window title exactly with any class name and does nothing when no window is
    ''' found.
    ''' </summary>
    Public Sub ActivateWindow(ByVal winTitle As String)
        Dim hwnd As IntPtr = FindWindow(Nothing, winTitle)
        If Not hwnd.Equals(IntPtr.Zero) Then
            SetForegroundWindow(hwnd)
        End If
    End Sub

    ''' <summary>
    ''' Passes a 255-space buffer and keeps the text before the first null character; a value "abc"
    ''' fills the buffer as "abc" plus a null, InStr returns 4, and Left takes 3 characters.
    ''' </summary>
    Public Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String
        Dim ReString As String
        Dim Rc As String = Space(255)
        GetPrivateProfileString(ApName, KeyName, Defaults, Rc, Len(Rc), Filename)
        ReString = Left$(Rc, InStr(Rc, vbNullChar) - 1)
        GetIni = ReString
    End Function
End Module
