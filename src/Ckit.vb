Imports System.Runtime.InteropServices
Module Ckit

    ''' <summary>
    ''' 1 while this add-in adds the shared licence menu, 0 when another add-in already has.
    ''' </summary>
    Public g_AddinMenuSW As Integer

    <DllImport("btm64si.dll",
    CharSet:=System.Runtime.InteropServices.CharSet.Ansi,
    SetLastError:=True,
    ExactSpelling:=True,
    EntryPoint:="sReturnLicense")> _
    Private Function sReturnLicense(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef szProgramID As String) As Boolean
    End Function

    ''' <summary>
    ''' Shows the licence's days left in the vendor's count-down dialog.
    ''' </summary>
    Public Sub Lkcheck()
        Try
            If sShowCountDownDialog(PROGRAM_ID, "1") Then Exit Sub
        Catch ex As Exception
        End Try
        MsgBox("ライセンス情報の取得ができないため残日数を表示できません。", vbExclamation, "ＣＡＤ便利ツール")
    End Sub

    ''' <summary>
    ''' Hands the licence back through the vendor's library.
    ''' </summary>
    Public Sub Henkyaku()
        Try
            If sReturnLicense(PROGRAM_ID) Then Exit Sub
        Catch ex As Exception
        End Try
        MsgBox("ライセンスの返却ができませんでした。", vbExclamation, "ＣＡＤ便利ツール")
    End Sub

End Module
