' The host's part and no more: registers the add-in as regasm does (or unregisters it, with /u),
' then does what the host does at start-up: creates the application with a part open, creates each
' registered add-in flagged to load at start-up and calls its ConnectToSW.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Module Program
    Function Main(ByVal args() As String) As Integer
        Dim addinAssembly As Assembly = GetType(RalleNia.SwAddin).Assembly
        If args.Length > 0 AndAlso args(0) = "/u" Then
            CallRegistration(addinAssembly, GetType(ComUnregisterFunctionAttribute))
            Console.WriteLine("Unregistered.")
            Return 0
        End If
        CallRegistration(addinAssembly, GetType(ComRegisterFunctionAttribute))

        Dim app As New SldWorks(If(args.Length > 0, args(0), "32.0.0"))
        Dim cookie As Integer = 0
        Dim addins As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\SolidWorks\Addins")
        For Each guid As String In If(addins Is Nothing, New String() {}, addins.GetSubKeyNames())
            Dim startup As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\SolidWorks\AddInsStartup\" & guid)
            If startup Is Nothing OrElse CInt(startup.GetValue(Nothing, 0)) <> 1 Then Continue For
            ' Without COM, the class is looked up by its GUID in the registered assembly.
            Dim addinType As Type = addinAssembly.GetTypes().FirstOrDefault(Function(t) "{" & t.GUID.ToString() & "}" = guid)
            If addinType Is Nothing Then Continue For
            Dim title As String = CStr(addins.OpenSubKey(guid).GetValue("Title"))
            Dim addin = CType(Activator.CreateInstance(addinType), SolidWorks.Interop.swpublished.SwAddin)
            cookie += 1
            If Not addin.ConnectToSW(app, cookie) Then
                Console.WriteLine(title & " did not load.")
                Continue For
            End If
            Console.WriteLine(title & " loaded. Menu items:")
            For Each docType As swDocumentTypes_e In {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocNONE}
                For Each item As String In app.Frame().GetSubMenus(docType, "コレクションキットR")
                    Console.WriteLine("  " & docType.ToString() & ": " & item & "@コレクションキットR")
                Next
            Next
            addin.DisconnectFromSW()
        Next
        Return 0
    End Function

    ''' <summary>Calls each method that carries the given attribute, as regasm does.</summary>
    Private Sub CallRegistration(ByVal addinAssembly As Assembly, ByVal attribute As Type)
        For Each t As Type In addinAssembly.GetTypes()
            For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                If m.IsDefined(attribute, False) Then m.Invoke(Nothing, New Object() {t})
            Next
        Next
    End Sub
End Module
