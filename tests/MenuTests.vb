Imports SolidWorks.Interop.sldworks
Imports Xunit

''' <summary>The add-in's menu callbacks, called as the host's menu calls them; the licence refuses here.</summary>
Public Class MenuTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        LicenceKeys.Remove()
    End Sub

    <Theory>
    <InlineData("PririmexSketch", "ライセンスの取得ができないため実行できません。")>
    <InlineData("PririmexLkcheck", "ライセンス情報の取得ができないため残日数を表示できません。")>
    <InlineData("PririmexLHenkyaku", "ライセンスの返却ができませんでした。")>
    Public Sub EachMenuRefusesWithItsLicenceMessage(ByVal callback As String, ByVal message As String)
        Dim addin As New SwAddin()
        ' Connects first, as the host does before any menu is clicked; the False result is
        ' ignored.
        addin.ConnectToSW(New SldWorks("32.0.0"), 1)
        Using modals As New Modals()
            ' CallByName calls the public callback by the name a menu entry gives, and each
            ' callback shows exactly its own licence message.
            CallByName(addin, callback, CallType.Method)
            Assert.Equal({message}, modals.Messages)
        End Using
    End Sub
End Class
