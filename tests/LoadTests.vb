Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Register, unregister and load the add-in as the host and regasm do.</summary>
Public Class LoadTests
    Implements IDisposable

    ''' <summary>
    ''' Removes the HKCU keys that ConnectToSW writes, so the next test does not see them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        LicenceKeys.Remove()
    End Sub

    <Fact>
    Public Sub RegisterWritesTheAddinKeysAndUnregisterDeletesThem()
        ' The class GUID in braces, the form in which the add-in subkeys are named and which
        ' Program matches.
        Dim guid As String = "{" & GetType(SwAddin).GUID.ToString() & "}"
        SwAddin.RegisterFunction(GetType(SwAddin))
        Try
            Dim addin As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\SolidWorks\Addins\" & guid)
            Assert.Equal("RalleNia", addin.GetValue("Title"))
            Assert.Equal("RalleNia description", addin.GetValue("Description"))
            Assert.Equal(1, Registry.CurrentUser.OpenSubKey("Software\SolidWorks\AddInsStartup\" & guid).GetValue(Nothing))
        Finally
            ' Unregisters even when an assertion fails, so neither the HKLM nor the HKCU key is
            ' left behind.
            SwAddin.UnregisterFunction(GetType(SwAddin))
        End Try
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\SolidWorks\Addins\" & guid))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\SolidWorks\AddInsStartup\" & guid))
    End Sub

    <Fact>
    Public Sub AnUnsupportedRevisionIsRefusedOnceWithItsMessageAndThenSilently()
        Dim app As New SldWorks("34.0.0")
        Using modals As New Modals()
            Assert.False(New SwAddin().ConnectToSW(app, 1))
            Assert.Single(modals.Messages)
            Assert.Contains("SolidWorks2026は、未対応バージョンのため", modals.Messages(0))
            ' The refusal stores a value "99" under the state key, and the next step rewrites it
            ' to a time five seconds ago.
            Assert.NotNull(Registry.CurrentUser.OpenSubKey(StateKey).GetValue("99"))

            ' A retry a few seconds after the refusal is refused with no message.
            Registry.CurrentUser.OpenSubKey(StateKey, True).SetValue("99", Format(Now.AddSeconds(-5), "yyyy'/'MM'/'dd HH':'mm':'ss"))
            ' Refused again with no second message, so the stored time holds back a repeat of the
            ' message.
            Assert.False(New SwAddin().ConnectToSW(app, 2))
            Assert.Single(modals.Messages)

            ' Another unsupported revision gets the general wording.
            Registry.CurrentUser.DeleteSubKeyTree(StateKey)
            Assert.False(New SwAddin().ConnectToSW(New SldWorks("30.0.0"), 3))
            Assert.Equal(2, modals.Messages.Count)
            Assert.DoesNotContain("SolidWorks2026", modals.Messages(1))
        End Using
    End Sub

    <Fact>
    Public Sub ASupportedRevisionStopsAtTheLicenceCheck()
        Dim app As New SldWorks("32.0.0")
        Using modals As New Modals()
            ' Revision 32.0.0 gets no revision message, and the refused licence then makes
            ' ConnectToSW return False.
            Assert.False(New SwAddin().ConnectToSW(app, 1))
            Assert.Empty(modals.Messages)
        End Using
        Assert.Equal("Colection Kit", Registry.CurrentUser.OpenSubKey(StateKey).GetValue("02"))
        ' The value "02" is written, yet no item is added under コレクションキットR when the connect stops
        ' at the licence.
        Assert.Equal(0, app.Frame().GetSubMenuCount(swDocumentTypes_e.swDocNONE, "コレクションキットR"))
    End Sub
End Class
