' A SolidWorks add-in that writes its own registration keys when registered for COM. On connect it
' rejects unsupported SolidWorks major revisions, runs the startup license check, then adds a
' part-document command and a license submenu. SolidWorks calls back menu methods by name on this
' instance after SetAddinCallbackInfo. The sketch command reruns the license check without the
' startup shortcut before opening CreateSketchForm.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorksTools

''' <summary>
''' The GUID forms the registry key names in RegisterFunction and UnregisterFunction; keys written
''' under an earlier GUID are not removed after it changes.
''' </summary>
<Guid("d36e5f23-07a7-4acb-9648-ee19cbf9d6bb"), ComVisible(True)>
<SwAddinAttribute(Description:="RalleNia description",
                     Title:="RalleNia",
                     LoadAtStartup:=True)>
Public Class SwAddin
    Implements SolidWorks.Interop.swpublished.SwAddin

#Region "Local Variables"
    Dim WithEvents iSwApp As SldWorks
    Dim addinID As Integer
#End Region

#Region "Dim const"
    ''' <summary>
    ''' Used both as the menu hint text and as the title of the sketch command's message boxes.
    ''' </summary>
    Public Const TOOLNAME As String = "スケッチ作成ツール"

#End Region

    Public ReadOnly Property SwApp() As SldWorks
        Get
            Return iSwApp
        End Get
    End Property

#Region "SolidWorks Registration"

    ''' <summary>
    ''' If the class lacks SwAddinAttribute, SWattr stays Nothing and reading Description throws the
    ''' NullReferenceException handled by the first Catch, before any startup key is written.
    ''' </summary>
    <ComRegisterFunction()>
    Public Shared Sub RegisterFunction(ByVal t As Type)
        Dim attrArray() As Object
        Dim SWattr As SwAddinAttribute = Nothing

        attrArray = Attribute.GetCustomAttributes(GetType(SwAddin), GetType(SwAddinAttribute))

        If attrArray.Length > 0 Then
            SWattr = DirectCast(attrArray(0), SwAddinAttribute)
        End If

        Try
            Dim hklm As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim hkcu As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser

            Dim keyname As String = "SOFTWARE\SolidWorks\Addins\{" & t.GUID.ToString() & "}"
            Dim addinkey As Microsoft.Win32.RegistryKey = hklm.CreateSubKey(keyname)
            ' The add-in key's default value is 0, followed by the description and title from the
            ' attribute.
            addinkey.SetValue(Nothing, 0)

            addinkey.SetValue("Description", SWattr.Description)
            addinkey.SetValue("Title", SWattr.Title)

            keyname = "Software\SolidWorks\AddInsStartup\{" & t.GUID.ToString() & "}"
            addinkey = hkcu.CreateSubKey(keyname)
            ' LoadAtStartup is stored as a DWORD in the current user's startup key.
            addinkey.SetValue(Nothing, SWattr.LoadAtStartup, Microsoft.Win32.RegistryValueKind.DWord)
        Catch e1 As System.NullReferenceException
            Console.WriteLine("There was a problem registering this dll: SWattr is null.\n " & e1.Message)
            Windows.Forms.MessageBox.Show("There was a problem registering this dll: SWattr is null.\n" + e1.Message)
        Catch e2 As Exception
            Console.WriteLine("There was a problem registering this dll: " & e2.Message)
            Windows.Forms.MessageBox.Show("There was a problem registering this dll: " & e2.Message)
        End Try
    End Sub

    <ComUnregisterFunction()>
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        Try
            Dim hklm As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim hkcu As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser

            Dim keyname As String = "SOFTWARE\SolidWorks\Addins\{" & t.GUID.ToString() & "}"
            ' DeleteSubKey throws when the key is missing, which skips the current-user deletion
            ' that follows and lands in the second Catch.
            hklm.DeleteSubKey(keyname)

            keyname = "Software\SolidWorks\AddInsStartup\{" & t.GUID.ToString() & "}"
            hkcu.DeleteSubKey(keyname)
        Catch e1 As System.NullReferenceException
            Console.WriteLine("There was a problem unregistering this dll: SWattr is null.\n " & e1.Message)
            Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: SWattr is null.\n" & e1.Message)
        Catch e2 As System.Exception
            Console.WriteLine("There was a problem unregistering this dll: " & e2.Message)
            Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: " & e2.Message)
        End Try

    End Sub

#End Region

#Region "SolidWorks Addin Implementation"
    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW
        Dim msg As String
        Dim icount As Integer
        Dim i As Integer
        Dim stitle As Object
        Dim SwVer As Double
        Dim LastDate As Date = MTimeCheck.DefautDate
        Dim span As TimeSpan

        iSwApp = CType(ThisSW, SldWorks)
        swApplication = CType(ThisSW, SldWorks)
        addinID = Cookie

        ' Registers this instance as the target for menu callback names such as PririmexSketch.
        iSwApp.SetAddinCallbackInfo(0, Me, addinID)

        ' Val of the first two revision characters gives the major revision, and only 31 through
        ' 33 continue. "32.1.0" gives 32, which passes; "34.0.0" gives 34, which is rejected with
        ' the message naming that release.
        SwVer = Val(Microsoft.VisualBasic.Left(iSwApp.RevisionNumber, 2))

        If SwVer < 31 Or SwVer > 33 Then
            Dim subkey As Microsoft.Win32.RegistryKey
            subkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If subkey IsNot Nothing Then
                ' Value 99 holds the time of the last rejection message. Its default is now,
                ' giving a span near 0, so the message is shown. A rejection 0.5 to 30 seconds
                ' after the previous one returns False without a message.
                LastDate = CDate(CStr(subkey.GetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))))

                span = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - LastDate
                If span.TotalSeconds >= 0.5 And span.TotalSeconds <= 30 Then subkey.Close() : Return False

            End If
            msg = "現在、使用中のツールはSolidWorks2025対応版です。" & vbCr & vbCr
            If SwVer = 34 Then
                msg = msg & "SolidWorks2026は、未対応バージョンのため、組込を中止します。"
            Else
                msg = msg & "未対応バージョンのため、組込を中止します。"
            End If

            MsgBox(msg, vbExclamation, "ＣＡＤ便利ツール")
            If subkey IsNot Nothing Then
                ' Records this rejection time, creating the key if needed, so a rejection within
                ' the next 30 seconds stays silent.
                subkey.SetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
                subkey.Close()
            Else
                Dim regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CKIT\" & PROGRAM_ID)
                regkey.SetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
                regkey.Close()
            End If

            Return False

        End If

        '２．ライセンスチェック
        If MTimeCheck.LicCheck(True) = False Then
            Return False
        End If

        ' Adds the part-document menu item whose callback is PririmexSketch.
        iSwApp.AddMenuItem3(swDocumentTypes_e.swDocPART, addinID, "スケッチ作成ツール@コレクションキットR", 0, "PririmexSketch", "", TOOLNAME, "")

        ' Stays 1 unless the submenu already contains the license-return item, which prevents
        ' adding the three submenu items twice.
        Ckit.g_AddinMenuSW = 1
        icount = iSwApp.Frame.GetSubMenuCount(swDocumentTypes_e.swDocNONE, "コレクションキットR")
        If (icount > 0) Then
            stitle = iSwApp.Frame.GetSubMenus(swDocumentTypes_e.swDocNONE, "コレクションキットR")
            For i = 0 To (icount - 1)
                If stitle(i) = "ライセンス返却" Then
                    Ckit.g_AddinMenuSW = 0
                    Exit For
                End If
            Next
        End If

        If Ckit.g_AddinMenuSW = 1 Then
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "@コレクションキットR", -1, "", "", "コレクションキットR", "")
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "ライセンス返却@コレクションキットR", -1, "PririmexLHenkyaku", "", "コレクションキットR", "")
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "残日数表示@コレクションキットR", -1, "PririmexLkcheck", "", "コレクションキットR", "")
        End If

        Return True

    End Function

    ''' <summary>
    ''' Removes only the part-document item, then releases the COM reference and forces collection
    ''' so the runtime wrapper is freed before SolidWorks unloads the add-in.
    ''' </summary>
    Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW
        iSwApp.RemoveMenu(swDocumentTypes_e.swDocPART, "スケッチ作成ツール@コレクションキットR", "")
        System.Runtime.InteropServices.Marshal.ReleaseComObject(iSwApp)
        iSwApp = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Return True
    End Function

    ''' <summary>
    ''' On Error Resume Next lets any failing statement fall through to the next one. The checks run
    ''' in order: license without the startup shortcut, then an active document, then a part
    ''' document, then no sketch in edit. The form is disposed on every exit path.
    ''' </summary>
    Sub PririmexSketch()
        On Error Resume Next

        Dim swModel As ModelDoc2
        Dim swActSketch As Sketch
        Dim swForm As CreateSketchForm

        If LicCheck(False) = False Then
            MsgBox("ライセンスの取得ができないため実行できません。", vbExclamation, "ＣＡＤ便利ツール")
            Exit Sub
        End If

        swForm = New CreateSketchForm

        swModel = iSwApp.ActiveDoc

        If (swModel Is Nothing) Then
            MsgBox("モデルのOpenに失敗しました。", vbCritical, TOOLNAME)
            swForm.Dispose()
            Exit Sub
        End If

        If (swModel.GetType <> swDocumentTypes_e.swDocPART) Then
            MsgBox("アクティブなドキュメントがパーツファイルではありません。", vbCritical, TOOLNAME)
            swForm.Dispose()
            Exit Sub
        End If

        swActSketch = swModel.GetActiveSketch2

        If Not (swActSketch Is Nothing) Then
            MsgBox("スケッチが編集中です。" & vbCrLf & "編集状態を解除してから実行して下さい。", vbCritical, TOOLNAME)
            swForm.Dispose()
            Exit Sub
        End If

        swForm.ShowDialog()
        swForm.Dispose()
    End Sub

    ''' <summary>
    ''' Menu callback for the remaining-days item; it delegates to Ckit.
    ''' </summary>
    Sub PririmexLkcheck()
        Ckit.Lkcheck()
    End Sub

    ''' <summary>
    ''' Menu callback for the license-return item; it delegates to Ckit.
    ''' </summary>
    Sub PririmexLHenkyaku()
        Ckit.Henkyaku()
    End Sub
#End Region

End Class
