Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports Xunit

''' <summary>
''' The sketch dialog's jobs, with the dialog opened behind the licence check once ConnectToSW has
''' set the application, and driven through its own buttons, grid and menu.
''' </summary>
Public Class DialogTests
    Implements IDisposable

    Private Const Done As String = "スケッチの作成が完了しました。"
    Private ReadOnly app As New SldWorks("32.0.0")
    Private ReadOnly part As ModelDoc2
    Private ReadOnly form As New CreateSketchForm()
    ''' <summary>
    ''' A fresh folder under the temp path for the CSV files; xUnit makes a new instance for each
    ''' test, so each test gets its own folder, and Dispose deletes it with its contents.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        ' At this revision ConnectToSW stops at the licence check and returns False, as LoadTests
        ' shows, so the result is ignored and only the call having run matters here.
        Call New SwAddin().ConnectToSW(app, 1)
        part = CType(app.ActiveDoc, ModelDoc2)
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(folder, True)
        ' Clears the HKCU keys that the connect call and licence check wrote, so the next test
        ' does not see them.
        LicenceKeys.Remove()
    End Sub

    ''' <summary>Shows the dialog with these rows in its grid.</summary>
    Private Sub Open(ParamArray rows()() As String)
        For Each row As String() In rows
            form.DataGridView1.Rows.Add(row)
        Next
        form.Show()
    End Sub

    ''' <summary>Clicks a button, answering what opens, and returns the messages shown.</summary>
    Private Function Click(ByVal button As Button, ParamArray answers() As Object) As List(Of String)
        ' The watcher must exist before the click, because a message box or file dialog blocks
        ' PerformClick until the watcher's timer answers it.
        Using modals As New Modals(answers)
            button.PerformClick()
            ' Returning inside Using still disposes the watcher and stops its timer; the caller
            ' gets the list of texts gathered up to then.
            Return modals.Messages
        End Using
    End Function

    ''' <summary>
    ''' Rows as "x,y,z" strings, leaving out the grid's new-row line; an empty cell joins as an
    ''' empty string, so a blank row reads ",,".
    ''' </summary>
    Private Function Grid() As String()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).
            Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToArray()
    End Function

    ''' <summary>Points in millimetres, "x,y,z".</summary>
    Private Shared Function Mm(ByVal points As IEnumerable(Of SketchPoint)) As String()
        ' Metres back to millimetres with trailing zeros dropped: a Y of 0.0805 m gives "80.5" and
        ' one of 0.02 m gives "20".
        Return points.Select(Function(p) String.Format("{0:0.###},{1:0.###},{2:0.###}", p.X * 1000, p.Y * 1000, p.Z * 1000)).ToArray()
    End Function

    <Theory>
    <InlineData("点", False)>
    <InlineData("点", True)>
    <InlineData("直線", False)>
    <InlineData("直線", True)>
    <InlineData("スプライン", False)>
    <InlineData("スプライン", True)>
    Public Sub RunDrawsTheGridInANewSketch(ByVal entity As String, ByVal threeD As Boolean)
        ' The first two rows are equal, so the expectation below also checks that a repeated row
        ' is drawn only once.
        Open({"10", "20", "30"}, {"10", "20", "30"}, {"40", "-50", "60"}, {"70", "80.5", "-90"})
        form.GroupBox2.Controls.Cast(Of RadioButton)().Single(Function(r) r.Text = entity).Checked = True
        ' RadioButton2 is the 3D choice: with it the sketch has no plane and keeps each Z.
        If threeD Then form.RadioButton2.Checked = True

        Assert.Equal({Done}, Click(form.Button1))

        Dim sketch As Sketch = part.Sketches.Single()
        ' Exactly one sketch was made, and it is closed again after the run because no sketch is
        ' left active.
        Assert.Null(part.GetActiveSketch2())
        Assert.Equal(If(threeD, Nothing, "正面"), sketch.Plane)
        Dim z As String() = If(threeD, {"-90", "60", "30"}, {"0", "0", "0"})
        ' Rows come out last first with the repeat gone: rows 4, 3 and 1 give 70,80.5,-90 then
        ' 40,-50,60 then 10,20,30, and in 2D every Z becomes 0.
        Dim expected As String() = {"70,80.5," & z(0), "40,-50," & z(1), "10,20," & z(2)}
        Select Case entity
            Case "点"
                Assert.Equal(expected, Mm(CType(sketch.GetSketchPoints2(), SketchPoint())))
            Case "直線"
                Dim lines = sketch.Segments.Cast(Of SketchLine)()
                ' Lines join consecutive points: the starts are the first two expected points and
                ' the ends the last two, so 70,80.5 to 40,-50 and then 40,-50 to 10,20.
                Assert.Equal(expected.Take(2), Mm(lines.Select(Function(l) l.StartPoint)))
                Assert.Equal(expected.Skip(1), Mm(lines.Select(Function(l) l.EndPoint)))
                ' Auto relations are still on after lines are drawn, as they were when the
                ' application started.
                Assert.True(app.GetUserPreferenceToggle(SolidWorks.Interop.swconst.swUserPreferenceToggle_e.swSketchAutoRelations))
            Case "スプライン"
                Assert.Equal(expected, Mm(sketch.Segments.Cast(Of SketchSpline)().Single().Points))
        End Select
    End Sub

    Private Function Csv(ByVal name As String, ParamArray lines() As String) As String
        Dim file As String = Path.Combine(folder, name)
        System.IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    <Fact>
    Public Sub ImportFillsTheGridAndRefusesABadHeaderOrValue()
        Open({"9", "9", "9"})
        ' As when the dialog opens: the grid focused, its first cell in edit.
        Dim view As DataGridView = form.DataGridView1
        view.Focus()
        view.BeginEdit(True)
        ' Yes answers the overwrite question and the path answers the open dialog; the short row
        ' "1,2" is read with Z as 0.
        Dim answers As Object() = {DialogResult.Yes, Csv("good.csv", "x,y,z", "1,2", "3,4.5,-6")}
        Assert.Equal({"既に座標データが存在します、データの上書きをおこないますか。"}, Click(form.Button3, answers))
        view.CurrentCell = view(1, 1)
        Assert.Equal({"1,2,0", "3,4.5,-6"}, Grid())

        answers = {DialogResult.Yes, Csv("header.csv", "x,z", "7,8")}
        ' A header naming only x and z is refused after the overwrite question, and the grid keeps
        ' the rows read before.
        Assert.Equal({"既に座標データが存在します、データの上書きをおこないますか。", "CSVファイルのヘッダが正しくないため読込を中止します。"}, Click(form.Button3, answers))
        Assert.Equal({"1,2,0", "3,4.5,-6"}, Grid())

        answers = {DialogResult.Yes, Csv("value.csv", "x,y", "7,8", "1234567,1")}
        ' The second message, after the overwrite question: a seven-digit value is refused, and
        ' the grid ends up empty rather than keeping the good row 7,8.
        Assert.Equal("入力値が不正のため読込を中止します。(桁数、非数値、全角)", Click(form.Button3, answers)(1))
        Assert.Empty(Grid())
    End Sub

    <Fact>
    Public Sub RunRefusesWithItsMessageAndDrawsNothing()
        ' Two equal rows count as one point, too few for a line (RadioButton4) or a spline
        ' (RadioButton5); the two messages differ in the final full stop, so each is matched as it
        ' stands.
        Open({"1", "2", "3"}, {"1", "2", "3"})
        form.RadioButton4.Checked = True
        Assert.Equal({"直線・スプラインを作成するには2組以上の座標値が必要です。"}, Click(form.Button1))
        form.RadioButton5.Checked = True
        Assert.Equal({"直線・スプラインを作成するには2組以上の座標値が必要です"}, Click(form.Button1))
        Assert.Empty(part.Sketches)

        ' A row with a blank Y is refused when points are drawn with RadioButton3.
        form.DataGridView1.Rows.Add("4", "", "6")
        form.RadioButton3.Checked = True
        Assert.Equal({"座標が未入力の点があります"}, Click(form.Button1))
        Assert.Empty(part.Sketches)

        ' With a 3D sketch already open, the run refuses and adds nothing to that sketch, the only
        ' one in the part.
        part.SketchManager.Insert3DSketch(True)
        Assert.Equal({"スケッチが編集中です。" & vbCrLf & "編集状態を解除してから実行して下さい。"}, Click(form.Button1))
        Assert.Empty(part.Sketches.Single().Segments)
    End Sub

    <Fact>
    Public Sub TypedValuesAreNormalisedOrRefused()
        Open({"1", "2", "3"})
        Dim view As DataGridView = form.DataGridView1
        For Each typed As String In {"abc", "200000", "01.250"}
            ' "abc" is typed into the new row, and the other two values into row 0's X cell.
            view.CurrentCell = view(0, If(typed = "abc", view.NewRowIndex, 0))
            view.BeginEdit(True)
            view.EditingControl.Text = typed
            Using modals As New Modals()
                ' Moving the current cell ends the edit and validates it while the watcher is
                ' listening.
                view.CurrentCell = view(1, 0)
                If typed = "01.250" Then
                    Assert.Empty(modals.Messages)
                Else
                    Assert.Equal({"入力値が不正です(桁数、非数値、全角)"}, modals.Messages)
                    ' Cancelling a refused edit restores the cell, so "abc" adds no row and
                    ' "200000" leaves X at 1, while "01.250" is stored as 1.25.
                    view.CancelEdit()
                End If
            End Using
        Next
        Assert.Equal({"1.25,2,3"}, Grid())
    End Sub

    <Fact>
    Public Sub RowHeaderMenuInsertsAboveAndDeletesTheSelectedRows()
        Open({"1", "1", "1"}, {"2", "2", "2"}, {"3", "3", "3"})
        Dim view As DataGridView = form.DataGridView1
        view.ClearSelection()
        view.Rows(0).Selected = True
        view.Rows(2).Selected = True
        Dim header As Rectangle = view.GetRowDisplayRectangle(2, False)
        ' OnMouseClick is protected, so reflection raises a right-click 5 pixels inside row 2's
        ' header to open the row menu.
        GetType(DataGridView).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(view, {New MouseEventArgs(MouseButtons.Right, 1, header.X + 5, header.Y + 5, 0)})
        Assert.True(form.ContextMenuStrip1.Visible)
        form.AddToolStripMenuItem.PerformClick()
        ' Insert adds a blank row above each selected row, here above 1,1,1 and above 3,3,3.
        Assert.Equal({",,", "1,1,1", "2,2,2", ",,", "3,3,3"}, Grid())

        view.ClearSelection()
        view.Rows(1).Selected = True
        view.Rows(3).Selected = True
        form.DelToolStripMenuItem.PerformClick()
        ' Rows 1 and 3 are 1,1,1 and the second blank row, so deleting them leaves the first blank
        ' row, 2,2,2 and 3,3,3.
        Assert.Equal({",,", "2,2,2", "3,3,3"}, Grid())
    End Sub

    <Fact>
    Public Sub ExportWritesTheGridThatImportsAgainUnchanged()
        ' An empty first row, as the CSV line ",," gives, does not hide the data below it.
        Open({"", "", ""}, {"1", "2", "0"}, {"3", "4.5", "-6"})
        Dim file As String = Path.Combine(folder, "out.csv")
        Assert.Equal({"指定された出力先への出力が完了しました。"}, Click(form.Button4, file))
        ' The export begins with the x,y,z header and writes the blank row as ",,".
        Assert.Equal({"x,y,z", ",,", "1,2,0", "3,4.5,-6"}, System.IO.File.ReadAllLines(file))

        form.DataGridView1.Rows.Clear()
        ' With the grid cleared, export refuses with this message alone.
        Assert.Equal({"対象データがないため、CSV出力処理を中止します。"}, Click(form.Button4))
        ' The path answers the open dialog, and the import gives back the exported rows, blank row
        ' included.
        Click(form.Button3, file)
        Assert.Equal({",,", "1,2,0", "3,4.5,-6"}, Grid())
    End Sub

    <Fact>
    Public Sub CloseAsksToSaveUnsavedDataAndClosesOnlyOnceSavedOrDeclined()
        Open({"1", "2", "3"})
        ' Yes, then the save dialog cancelled: the form stays open with its data.
        Assert.Equal({"変更を保存しますか?"}, Click(form.Button2, DialogResult.Yes))
        Assert.True(form.Visible)
        Assert.Equal({"1,2,3"}, Grid())

        Assert.Equal({"変更を保存しますか?"}, Click(form.Button2, DialogResult.No))
        ' No closes the form without saving: it is disposed and no file appears in the test
        ' folder.
        Assert.True(form.IsDisposed)
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

    <Theory>
    <InlineData(False, "0,0,0", "10,0,0", "10,10,0")>
    <InlineData(False, "1.4,5,0", "1,5,0")>
    <InlineData(True, "1,2,3", "1,2,1")>
    Public Sub PointsKeepEveryRowThatDiffersFromTheOneBefore(ByVal threeD As Boolean, ParamArray rows() As String)
        Open(rows.Select(Function(r) r.Split(","c)).ToArray())
        If threeD Then form.RadioButton2.Checked = True
        Assert.Equal({Done}, Click(form.Button1))
        ' Each listed row differs from the one before, by as little as 0.4 mm or only in Z, and
        ' every row is drawn, last row first.
        Assert.Equal(rows.Reverse(), Mm(CType(part.Sketches.Single().GetSketchPoints2(), SketchPoint())))
    End Sub
End Class
