' Gates the add-in behind a license check run by a native library and keeps per-user state for it
' in a current-user registry key named after PROGRAM_ID. Value 01 holds the time of the last call,
' 02 holds a name string that is rewritten to mark whether the last check passed or failed, and 03
' holds the time the countdown dialog was last shown. LicCheck reads or creates that key, calls
' sEnviromentInitialize and then swRegularLicenseCheck2, and only when both pass asks
' NeedShowCountDown whether to show sShowCountDownDialog.
Imports System.Runtime.InteropServices
Module MTimeCheck


    Public Const PROGRAM_ID As String = "BTKIT0010100SWCK2010"
    Public Const FLAG_TRIAL As String = "0"
    Public Const SW_TERGET_VERSION As String = "SW2023/SW2024/SW2025"
    Public Const TRIAL_DURATION As String = "30"
    ''' <summary>
    ''' Fallback when registry values are missing; a newly created key also uses it as the last
    ''' check time, so the first passing check always shows the countdown dialog.
    ''' </summary>
    Public ReadOnly DefautDate As Date = "2010/03/01"

    ''' <summary>
    ''' Strings are marshalled as ANSI by reference; the Boolean returned here becomes LicCheck's
    ''' result on days when the dialog is shown.
    ''' </summary>
    <DllImport("btm64si.dll",
        CharSet:=System.Runtime.InteropServices.CharSet.Ansi,
        SetLastError:=True,
        ExactSpelling:=True,
        EntryPoint:="sShowCountDownDialog")> _
Friend Function sShowCountDownDialog(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef szProgramID As String,
                                           <MarshalAs(UnmanagedType.VBByRefStr)> ByRef sMode As String) As Boolean
    End Function

    <DllImport("btm64si.dll",
    CharSet:=System.Runtime.InteropServices.CharSet.Ansi,
    SetLastError:=True,
    ExactSpelling:=True,
    EntryPoint:="swRegularLicenseCheck2")> _
    Private Function swRegularLicenseCheck2(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef szProgramID As String) As Boolean
    End Function

    <DllImport("btm64si.dll",
    CharSet:=System.Runtime.InteropServices.CharSet.Ansi,
    SetLastError:=True,
    ExactSpelling:=True,
    EntryPoint:="sEnviromentInitialize")> _
    Private Function sEnviromentInitialize(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef szProgramID As String,
                                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szTrialOnly As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szTarget As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szUseDay As String) As Boolean
    End Function

    ''' <summary>
    ''' Returns True only when both native checks pass and either no dialog is due or the dialog
    ''' returns True; isBootSequence is True from ConnectToSW and False from the sketch command.
    ''' </summary>
    Public Function LicCheck(isBootSequence As Boolean) As Boolean
        Dim rKey As Microsoft.Win32.RegistryKey
        Dim infoKey As Microsoft.Win32.RegistryKey
        Dim createDate As Date
        Dim lastCheckdate As Date
        Dim userName As String
        Dim span As TimeSpan
        Try

            rKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If rKey Is Nothing Then
                ' A first run writes both timestamps as now and the success name string, then
                ' continues into the full check.
                rKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(
                                    "Software\CKIT\" & PROGRAM_ID)
                rKey.SetValue("01", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))       '最終アクセス日
                rKey.SetValue("02", "Collection Kit")           'ユーザー名称
                rKey.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))     '最終ライセンスチェック日
                lastCheckdate = DefautDate
            Else
                ' Timestamps are stored as "yyyy/MM/dd HH:mm:ss" text and parsed back with CDate.
                createDate = CDate(rKey.GetValue("01", DefautDate))
                userName = CStr(rKey.GetValue("02", "Colection Kit"))
                lastCheckdate = CDate(rKey.GetValue("03", DefautDate))

                ' Formatting and parsing the current time drops fractional seconds, so the span is
                ' in whole seconds, like the stored value.
                span = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - createDate

                ' At startup, if the last check left the "Colection Kit" marker and the last call
                ' was 0 to 30 seconds ago, the native check is skipped. A failure at 10:00:00
                ' followed by a reload at 10:00:20 gives 20 seconds, so it returns False; a reload
                ' at 10:00:45 runs the full check.
                If isBootSequence AndAlso userName = "Colection Kit" AndAlso span.TotalSeconds >= 0 And span.TotalSeconds <= 30 Then
                    Return False
                End If

            End If

            ' SupressCountDownMessage is written only when this key is first created; an existing
            ' value is left as it is.
            infoKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\BTINFOX\" & PROGRAM_ID, True)
            If infoKey Is Nothing Then
                infoKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(
                                      "Software\BTINFOX\" & PROGRAM_ID)
                infoKey.SetValue("SupressCountDownMessage", "1")       '起動時のライセンスチェックメッセージを表示しない設定

            End If

            If sEnviromentInitialize(PROGRAM_ID, FLAG_TRIAL, SW_TERGET_VERSION, TRIAL_DURATION) = False Then
                rKey.SetValue("02", "Colection Kit")           'ユーザー名称
                Return False
            End If
            If swRegularLicenseCheck2(PROGRAM_ID) = False Then
                rKey.SetValue("02", "Colection Kit")           'ユーザー名称
                Return False
            End If

            My.Computer.FileSystem.CreateDirectory("c:\Pririmex_SWUtility")
            ' Resets the name string to the success form, clearing any earlier failure marker.
            rKey.SetValue("02", "Collection Kit")           'ユーザー名称
            If NeedShowCountDown(lastCheckdate) = False Then
                Return True
            End If


            ' Value 03 is updated before the dialog is shown, so later calls on the same day
            ' return True without showing it again.
            rKey.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))     '最終ライセンスチェック日
            Return sShowCountDownDialog(PROGRAM_ID, "0")

        Catch ex As Exception
            ' Marks failure only if the key exists; the key is not created on this path.
            rKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If rKey IsNot Nothing Then
                rKey.SetValue("02", "Colection Kit")           'ユーザー名称
            End If
            Return False
        Finally
            ' Finally runs after every Return, including the early startup return, so 01 always
            ' holds the time of the most recent call. Repeated reloads within 30 seconds therefore
            ' keep moving the window forward.
            rKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If rKey IsNot Nothing Then
                rKey.SetValue("01", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))   '最終アクセス日
            End If
        End Try
    End Function

    ''' <summary>
    ''' Measures from midnight of the last check day. A last check at 23:50, followed by a call at
    ''' 00:10 the next day, gives 1 day and 10 minutes, so Days is 1 and the result is True. A last
    ''' check at 08:00 followed by a call at 18:00 the same day gives 0, so the result is False.
    ''' </summary>
    Private Function NeedShowCountDown(lastCheckdate As Date) As Boolean
        Return (CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - lastCheckdate.Date).Days > 0
    End Function

End Module
