' A Windows Forms dialog that collects X, Y and optional Z coordinates in a three-column grid,
' loads and saves them as CSV, and turns them into points, line segments or a spline in the active
' SolidWorks document, either in a 2D sketch on the plane named 正面 or in a 3D sketch. CSV import
' and cell validation both check values against the pattern strFormat and the ±MaxMinValue range,
' and CellValidated rewrites each edited value in a short decimal form. The three drawing routines
' follow one recipe. Each checks that a document is open and that no sketch is being edited, then
' copies the grid rows into the x, y, z field arrays divided by 1000, skipping a row equal to the
' point kept just before it. It then brings the application window forward, opens a sketch, adds
' geometry from the last point back to the first, and closes the sketch. saveflag links the edit,
' import and export handlers to the close button, which offers an export while data is unsaved.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Text
Imports System

Public Class CreateSketchForm

  ''' <summary>
  ''' The active document, taken from swApplication.ActiveDoc at the start of Sketch and Line; PLine
  ''' declares its own local copy, but its Finally block writes to this field.
  ''' </summary>
  Private swModel As ModelDoc2
  Private strFilename As String
  Private FileName As String
  ''' <summary>
  ''' Kept points in API units (grid value / 1000), grown with ReDim Preserve while rows are read;
  ''' entries 0 to count are the valid ones, and the drawing loops walk them from the highest index
  ''' down to 0.
  ''' </summary>
  Dim x() As Double, y() As Double, z() As Double
  Dim boolstatus As Boolean
  Dim skPoint As SketchPoint
  ''' <summary>
  ''' Coordinates of the last point kept; a row equal to it is skipped, so only consecutive repeats
  ''' are dropped, not repeats that are further apart.
  ''' </summary>
  Dim ForeX, ForeY, ForeZ As Double

  '配列１～３の座標設定
  Const XColumn As Integer = 0 'Dataグリッドの座標値の列(Xの列)
  Const YColumn As Integer = 1 'Dataグリッドの座標値の列(Yの列)
  Const ZColumn As Integer = 2 'Dataグリッドの座標値の列(Zの列)
  ''' <summary>
  ''' Number of points kept while the grid is read, then turned into the last valid index (count -
  ''' 1) and counted down by the drawing loops; each Finally block resets it to 0.
  ''' </summary>
  Dim count As Integer  '座標点作成の引数
  Dim ExistCheck As String
  ''' <summary>
  ''' Grid row being read; it advances on every non-new row, kept or skipped, so it moves in step
  ''' with the loop's rowindex.
  ''' </summary>
  Dim xlRow As Integer 'Dataグリッドの行バインド

  Dim PointArray
  Dim skSegment As SketchSpline
  Dim Points() As Double
  ''' <summary>
  ''' XCount is the write position in Points (steps of 3), MaxCount is its last index, and GyoCount
  ''' is the number of kept points that is compared with the sketch's point count.
  ''' </summary>
  Dim XCount As Integer, GyoCount As Integer, MaxCount As Integer
  Dim skLine As SketchLine

  Dim swModelWindow As ModelWindow
  Dim HWnd As Long
  Dim wintitle As String
  Dim instance As System.Diagnostics.Process
  Dim pid As Long
  Dim p As Process

  Dim vConstraint, vSketchPt As Object
  Dim swSketch As Sketch
  Dim swSketchPt As SketchPoint
  Dim bRet As Boolean
  Dim swSkRelMgr As SketchRelationManager
  Dim swSkRel As SketchRelation
  Dim swSketchMgr As SketchManager

  '点と直線で用いる変数 
  Dim LineError As Integer
  Dim PointCount As Integer
  Dim SketchPointArray
  ''' <summary>
  ''' Set to 1 while Line has switched the automatic sketch relations preference off, so that its
  ''' Finally block knows to switch it back on.
  ''' </summary>
  Dim SnapOff As Integer

  Dim bflag As Boolean = False
  Dim XNumericCheck As Boolean, YNumericCheck, ZNumericCheck As Boolean
  ''' <summary>
  ''' True after a CSV load or export, False as soon as any cell is validated; Button2 offers the
  ''' export only while it is False and the grid holds a value.
  ''' </summary>
  Dim saveflag As Boolean = False

  ''' <summary>
  ''' An optional minus, one to six integer digits, then optionally a point with up to six decimals:
  ''' -123.456 and "7." match, 1234567 and 1.2345678 do not, and full-width digits fail because
  ''' [0-9] covers ASCII digits only.
  ''' </summary>
  Const strFormat As String = "^-?[0-9]{1,6}(\.[0-9]{0,6})?$"
  ''' <summary>
  ''' Upper limit of a coordinate; the checks use -MaxMinValue as the lower limit.
  ''' </summary>
  Const MaxMinValue As Double = 100000
  
  ''' <summary>
  ''' Closes the form, first offering the CSV export when saveflag is False and DataGridDataHas
  ''' finds a value.
  ''' </summary>
  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    ''　保存されていないデータがあり、変更が保存されていない場合
    ''　－MsgBoxを表示し、「はい」をクリックすると、Button4のclickイベントを実行し、保存できたら閉じる
    ''　－「何もしない」をクリックすると、このフォームを閉じる
    If saveflag = False And DataGridDataHas() = True Then 'データがある場合true
      ' On Yes the form closes only once the export has written a file; a cancelled or failed
      ' export keeps it open with its data.
      Select Case MsgBox("変更を保存しますか?", MsgBoxStyle.YesNo, "スケッチ作成ツール")
        Case MsgBoxResult.Yes
          Button4_Click(sender, e)
          If saveflag Then Me.Close()
        Case MsgBoxResult.No
          Me.Close()
      End Select
    Else
      Me.Close()
    End If

  End Sub

  ''' <summary>
  ''' Returns True at the first X, Y or Z cell that holds any value, including an empty string;
  ''' cells that were never set stay Nothing and are not counted, so a grid with only untouched rows
  ''' returns False.
  ''' </summary>
  Private Function DataGridDataHas() As Boolean
    'エクセルモードでデータが入力されている場合は、trueを返す。
    Dim data_Ex_b As Boolean = False
    For i As Integer = 0 To DataGridView1.Rows.Count - 1
      'X座標
      If DataGridView1(XColumn, i).Value IsNot Nothing Then
        data_Ex_b = True
        Exit For
      End If
      'Y座標
      If DataGridView1(YColumn, i).Value IsNot Nothing Then
        data_Ex_b = True
        Exit For
      End If
      'Z座標
      If DataGridView1(ZColumn, i).Value IsNot Nothing Then
        data_Ex_b = True
        Exit For
      End If
    Next
    Return data_Ex_b
  End Function

  ''' <summary>
  ''' Loads a user-chosen CSV into the grid after confirming any overwrite. The file must start with
  ''' an x,y or x,y,z header, and each later line is split on commas with every non-blank field
  ''' checked against strFormat and the ±100000 range. The first bad field clears the grid and ends
  ''' the load.
  ''' </summary>
  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    
    '　CSV取込処理でエラーが存在する場合はfalse
    Dim CSVinput_Error_b As Boolean

    ''データグリッドにデータがある場合は、今のデータは上書き処理するのか確認メッセージを表示。
    ''「いいえ」を選択された場合は処理を抜ける。
    ''「はい」を選択された場合は処理を続行していく。
    If DataGridDataHas() = True Then
      Dim determination As Integer
      determination = MsgBox("既に座標データが存在します、データの上書きをおこないますか。", _
                             MsgBoxStyle.YesNo, "スケッチ作成ツール")
      ' 分岐処理
      Select Case determination
        Case MsgBoxResult.Yes
          ' 処理は実行
        Case MsgBoxResult.No
          ' 処理を中断
          Me.Visible = True
          Exit Sub
      End Select
    End If

    Me.OpenFileDialog1.Filter = "CSVファイル(*.csv)|*.csv"
    Me.OpenFileDialog1.FilterIndex = 1
    Me.OpenFileDialog1.FileName = ""
    Me.OpenFileDialog1.Title = "開くファイルを選択してください"
    Me.OpenFileDialog1.RestoreDirectory = True

    Try
      If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
        'フルパスを取得する
        strFilename = OpenFileDialog1.FileName
        '選択したファイル名を取得する
        FileName = OpenFileDialog1.SafeFileName
        TextBox1.Text = Me.strFilename
        If strFilename = "" Then
          MsgBox("指定したCSVファイルが見つかりません。", MsgBoxStyle.Critical, "スケッチ作成ツール")
          Me.Visible = True
          Exit Sub
        End If
        ' A path that does not exist skips the load but still reaches the code after this If,
        ' which sets saveflag and enables the buttons with the grid left as it was.
        If IO.File.Exists(strFilename) Then
          '読み込むCSVファイル、UTF-8、BOM無し
          Dim encoding As System.Text.Encoding
          encoding = System.Text.Encoding.GetEncoding("utf-8")
          'CSVファイルをすべて読み込む
          Dim lines() As String = IO.File.ReadAllLines(strFilename, encoding)
          'ヘッダーチェック
          If lines.Length > 0 AndAlso (LCase(lines(0)) = "x,y" Or LCase(lines(0)) = "x,y,z") Then
          Else
            ' The header comparison ignores case but not spaces, so "X,Y,Z" passes while "x, y, z"
            ' stops the load here and clears the path box.
            MsgBox("CSVファイルのヘッダが正しくないため読込を中止します。", MsgBoxStyle.Critical, "スケッチ作成ツール")
            TextBox1.Text = ""
            Exit Sub
          End If

          'データグリッド初期化
          DataGridView1.Rows.Clear()
          ' Three text columns are made even for an x,y file, since short rows are padded with a Z
          ' below.
          DataGridView1.ColumnCount = 3
          'データグリッドのヘッダー名を指定
          DataGridView1.Columns(XColumn).HeaderText = "X座標"
          DataGridView1.Columns(YColumn).HeaderText = "Y座標"
          DataGridView1.Columns(ZColumn).HeaderText = "Z座標"

          '読み込んだデータをデータグリッドへ。
          Dim i As Integer
          ' Index 0 holds the header, so data starts at index 1; a file with only a header adds no
          ' rows.
          For i = 1 To UBound(lines)
            ' Fields stay as text, and a blank field stays blank in the grid; an empty line splits
            ' into one blank field, which adds a row with only its X cell set to "".
            Dim line() As String = Split(lines(i), ",")
            For j As Integer = 0 To UBound(line)
              If line(j) = "" Then
                'ブランクはなにも処理せず(後で0に変換)
              Else
                '文字数及び、全角チェック
                If Regex.IsMatch(line(j), strFormat) = False Then
                  MsgBox("入力値が不正のため読込を中止します。(桁数、非数値、全角)", MsgBoxStyle.Critical, "スケッチ作成ツール")
                  DataGridView1.Rows.Clear()
                  CSVinput_Error_b = True
                  ' Exit For leaves only the field loop; the flag tested after it leaves the line
                  ' loop as well.
                  Exit For
                End If
                '数字・文字数　チェック
                If ((line(j) < -MaxMinValue) Or (System.Convert.ToDouble(line(j)) > MaxMinValue)) = False Then
                Else
                  ' The pattern still lets through values up to 999999.999999, so this range test
                  ' is what rejects, for example, 150000.
                  MsgBox("入力値が不正のため読込を中止します。(桁数、非数値、全角)", MsgBoxStyle.Critical, "スケッチ作成ツール")
                  DataGridView1.Rows.Clear()
                  CSVinput_Error_b = True
                  Exit For
                End If
              End If
            Next
            ' A line whose fields all pass and that has exactly two of them (x,y) gets a Z of "0",
            ' so loaded x,y files fill all three columns.
            If CSVinput_Error_b = True Then Exit For
            'データ行に1組で値が入力されている場合は、Z座標に0を追加
            If UBound(line) = 1 Then ReDim Preserve line(2) : line(2) = "0"
            'データグリッドに追加
            DataGridView1.Rows.Add(line)
          Next i
          ' Mono keeps the edit box of the cell that was in edit before the rows were loaded.
          DataGridView1.RefreshEdit()
        End If

      Else
        'キャンセルの場合
        '    処理がキャンセルされた場合
        Me.Visible = True
        Exit Sub
      End If

      ' On a rejected file the grid and path box are emptied, but the code below still runs,
      ' setting saveflag and enabling the buttons.
      If CSVinput_Error_b = True Then
        DataGridView1.Rows.Clear()
        TextBox1.Text = ""
      End If

      ''条件が整ったため-True
      saveflag = True
      '**--ヘッダー位置揃え--**
      DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
      DataGridView1.Columns(XColumn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
      DataGridView1.Columns(YColumn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
      DataGridView1.Columns(ZColumn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    
      ' Drawing (Button1), export (Button4) and GroupBox1 are enabled once a load attempt has got
      ' this far.
      Button1.Enabled = True
      Button4.Enabled = True
      GroupBox1.Enabled = True
    Catch ex As System.IO.IOException
      ' Only IOException is handled, such as a file held open by another program; the dialog
      ' itself also runs inside this Try.
      MessageBox.Show("別のプロセスで使用されているため、プロセスはファイルにアクセスできません。", "スケッチ作成ツール", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
    End Try
  End Sub

  ''' <summary>
  ''' Starts with no path shown, RadioButton1 (2D sketch) and RadioButton3 (points) checked.
  ''' </summary>
  Private Sub CreateSketchForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    '初期化
    TextBox1.Text = ""
    RadioButton1.Checked = True
    RadioButton3.Checked = True
  End Sub

  ''' <summary>
  ''' Checks a typed value before the grid stores it. The text is normalized and tested against
  ''' strFormat and the ±100000 range, and setting e.Cancel keeps the cell in edit mode when a test
  ''' fails; an empty value is accepted. saveflag is cleared first, even for a cell whose text did
  ''' not change.
  ''' </summary>
  Private Sub DataGridView1_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
    saveflag = False
    Dim view As DataGridView = DirectCast(sender, DataGridView)
    '入力されていないセル(新しい行を含む)では検証を行わない
    ' The editing control tells whether the text was changed; Mono's grid never reports a dirty cell,
    ' and keeps a row typed into as its new row until the edit is committed.
    If view.EditingControl Is Nothing OrElse Not CType(view.EditingControl, IDataGridViewEditingControl).EditingControlValueChanged Then Exit Sub
    '数値の前の不要なゼロを除去する
    Dim test As String = e.FormattedValue.ToString.TrimStart("0")
    If e.FormattedValue.ToString = "" Then
    Else
      Dim doubleVal As Double
      ' A value that parses is rebuilt from the Double, dropping leading and trailing zeros:
      ' "007.50" becomes "7.50000000000000000000", then "7." after TrimEnd, which the pattern
      ' accepts.
      If Double.TryParse(e.FormattedValue.ToString, doubleVal) Then
        '小数点前後の不要なゼロを除去する
        test = doubleVal.ToString("F20")
        test = test.TrimEnd("0")
      Else
        ' Text that does not parse is cancelled here but still goes on to the pattern test with
        ' its leading zeros removed, and that test then shows the message.
        e.Cancel = True
      End If
      '先頭が小数点だったら0を追加する
      If test.Length > 1 And test.Substring(0, 1) = "." Then
        ' Only text that did not parse can start with a point here, since F20 output starts with a
        ' digit or a minus; for example, "0.1.2" trimmed to ".1.2" becomes "0.1.2" again and still
        ' fails the pattern.
        test = "0" & test
      End If
      '文字数及び、全角チェック
      If test = "" Then
      Else
        ' Large or over-precise values fail here: 1234567 becomes "1234567." with seven integer
        ' digits, and 0.1234567 keeps seven decimals.
        If Regex.IsMatch(test, strFormat) = False Then
          MsgBox("入力値が不正です(桁数、非数値、全角)", MsgBoxStyle.Critical, "スケッチ作成ツール")
          e.Cancel = True
          Exit Sub
        End If
        '数字チェック
        If System.Convert.ToDouble(test) < -MaxMinValue Or System.Convert.ToDouble(e.FormattedValue) > MaxMinValue Then
          ' The lower bound is tested on the normalized text and the upper on the typed value;
          ' once the pattern has passed, both parse to the same number.
          MsgBox("入力値が不正です(桁数、非数値、全角)", MsgBoxStyle.Critical, "スケッチ作成ツール")
          e.Cancel = True
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Also runs when editing ends, since Mono's grid stores the typed value after CellValidated.
  ''' </summary>
  Private Sub DataGridView1_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValidated, DataGridView1.CellEndEdit
    ' Rewrites a non-empty cell as its number with up to six decimals and no trailing zeros or
    ' point: 3 becomes "3.000000", then "3.", then "3"; 7.5 becomes "7.5".
    Dim view As DataGridView = DirectCast(sender, DataGridView)
    If view(e.ColumnIndex, e.RowIndex).Value IsNot Nothing Then
      Dim txt As String
      'テキストボックスの書式指定
      If view(e.ColumnIndex, e.RowIndex).Value <> "" Then
        txt = (System.Convert.ToDouble(view(e.ColumnIndex, e.RowIndex).Value)).ToString("F6")
        txt = txt.TrimEnd("0")
        If (txt.Substring(txt.Length - 1, 1) = ".") Then
          'F6と末尾の小数点を削除
          txt = txt.Substring(0, txt.Length - 1)
        End If
      Else
        ' An empty string is written back unchanged.
        txt = view(e.ColumnIndex, e.RowIndex).Value
      End If
      'データグリッドビューに値を格納
      DataGridView1(e.ColumnIndex, e.RowIndex).Value = txt
    End If
    'エラー表示をクリア
    view.Rows(e.RowIndex).ErrorText = Nothing
  End Sub

  ''' <summary>
  ''' Offers ContextMenuStrip1 only over the row header column, whose index is -1; over data cells
  ''' no menu opens.
  ''' </summary>
  Private Sub DataGridView1_CellContextMenuStripNeeded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellContextMenuStripNeededEventArgs) Handles DataGridView1.CellContextMenuStripNeeded
    Console.WriteLine(e.ColumnIndex.ToString())
    If e.ColumnIndex < 0 Then
      'ヘッダー部上ではメニューを表示
      e.ContextMenuStrip = ContextMenuStrip1
    Else
      'ヘッダー部以外ではnullをセットして押せなくする
      e.ContextMenuStrip = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Exports the grid as CSV. It refuses when no row has content, asks for a target file, writes an
  ''' x,y,z header and one line per row, and sets saveflag only after the file has been written and
  ''' closed.
  ''' </summary>
  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    ''グリッドの値が存在しない場合消去メッセージを表示後処理を終了

    Try
      ' Stays True only when each non-new row has all three cells set to empty strings, or when
      ' there are no rows. A row with a Nothing cell or any non-empty cell ends the scan with
      ' False, so a partly blank row added after a CSV load still counts as data.
      Dim nonedata As Boolean = True
      For rowindex As Short = 0 To DataGridView1.Rows.Count - 1
        If DataGridView1.Rows(rowindex).IsNewRow = True Then Continue For
        'CSV一括入力の後に、データを追加される場合があるため、null検索を入れる。
        If IsNothing(DataGridView1(XColumn, rowindex).Value) Or IsNothing(DataGridView1(YColumn, rowindex).Value) Or IsNothing(DataGridView1(ZColumn, rowindex).Value) Then
          nonedata = False
          Exit For
        End If
        If DataGridView1(XColumn, rowindex).Value.ToString <> "" Or DataGridView1(YColumn, rowindex).Value.ToString <> "" Or DataGridView1(ZColumn, rowindex).Value.ToString <> "" Then
          nonedata = False
          Exit For
        End If
      Next
      If nonedata = True Then
        MsgBox("対象データがないため、CSV出力処理を中止します。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Exit Sub
      End If
    Catch ex As Exception
      ' An exception during the scan skips the refusal and goes straight on to the save dialog.
      Exit Try
    End Try

    Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog()

    SaveFileDialog1.FileName = "新しいファイル.csv"
    SaveFileDialog1.Filter = "CSVファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
    SaveFileDialog1.FilterIndex = 1
    SaveFileDialog1.Title = "CSVファイルの出力先を選択してください"
    SaveFileDialog1.RestoreDirectory = True
    SaveFileDialog1.OverwritePrompt = True '上書き時の警告有
    SaveFileDialog1.CheckPathExists = True
    Try
      If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
        Console.WriteLine(SaveFileDialog1.FileName)
        If SaveFileDialog1.FileName = "" Then
          Exit Sub
        Else
          ' UTF8Encoding(False) writes no BOM, and append = False replaces an existing file, which
          ' OverwritePrompt has already asked the user to confirm.
          Using sw As System.IO.StreamWriter = New System.IO.StreamWriter(SaveFileDialog1.FileName, False, New System.Text.UTF8Encoding(False))
            'ヘッダー行の入力
            'XYZのカンマ区切り形式で内容を保存する
            sw.WriteLine("x,y,z")

            For rowindex As Short = 0 To DataGridView1.Rows.Count - 1
              If DataGridView1.Rows(rowindex).IsNewRow Then
                Continue For
              End If
              'X座標
              Dim sx As String
              ' Missing or DBNull cells are written as empty fields so each line keeps three
              ' fields, for example "1.5,,0", which Button3_Click reads back as a blank Y.
              If IsNothing(DataGridView1(XColumn, rowindex).Value) Or DataGridView1(XColumn, rowindex).Value Is DBNull.Value Then
                sx = ""
              Else
                sx = DataGridView1(XColumn, rowindex).Value.ToString()
              End If
              'Y座標
              Dim sy As String
              If IsNothing(DataGridView1(YColumn, rowindex).Value) Or DataGridView1(YColumn, rowindex).Value Is DBNull.Value Then
                sy = ""
              Else
                sy = DataGridView1(YColumn, rowindex).Value.ToString()
              End If
              'Z座標
              Dim sz As String
              If IsNothing(DataGridView1(ZColumn, rowindex).Value) Or DataGridView1(ZColumn, rowindex).Value Is DBNull.Value Then
                sz = ""
              Else
                sz = DataGridView1(ZColumn, rowindex).Value.ToString()
              End If

              Dim csvLine As String
              csvLine = String.Format("{0},{1},{2}", sx, sy, sz)
              sw.WriteLine(csvLine)
            Next
          End Using
          MsgBox("指定された出力先への出力が完了しました。", MsgBoxStyle.OkOnly, "スケッチ作成ツール")
          saveflag = True 'CSV出力完了
        End If
      End If

    Catch ex_i As System.IO.IOException
      ' A failed write, for example to a file open in another program, leaves saveflag unchanged,
      ' so the close button still offers the export.
      MsgBox("ファイルが使用中のため書き込めません。", MsgBoxStyle.Critical, "スケッチ作成ツール")
    Catch ex_s As Exception
      MsgBox("ファイル出力処理でエラーが発生しました。", MsgBoxStyle.Critical, "スケッチ作成ツール")
    End Try


  End Sub


  ''' <summary>
  ''' Chooses the drawing routine from RadioButton3 (points), RadioButton4 (lines) or RadioButton5
  ''' (spline); with none of them checked, nothing happens.
  ''' </summary>
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    If RadioButton3.Checked = True Then
      Sketch()
    ElseIf RadioButton4.Checked = True Then
      Line()
    ElseIf RadioButton5.Checked = True Then
      PLine()
    End If
  End Sub

  ''' <summary>
  ''' Creates one sketch point per kept grid row, in 2D on the plane 正面 or in a new 3D sketch, then
  ''' compares the sketch's point count with the number of rows kept.
  ''' </summary>
  Private Sub Sketch()
    Try
      ' The form is hidden while the application is being driven, and Finally shows it again,
      ' including after the early exits.
      Me.Visible = False

      swModel = CType(swApplication.ActiveDoc, ModelDoc2)
      If swModel Is Nothing Then
        MsgBox("モデルのOpenに失敗しました。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If

      '  //---- Check for active sketch ----
      swSketch = CType(swModel.GetActiveSketch2(), Sketch)
      If Not swSketch Is Nothing Then
        MsgBox("スケッチが編集中です。" & vbCrLf & "編集状態を解除してから実行して下さい。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If

      '初期化
      xlRow = 0 'データグリッドのRowIndex初期化
      count = 0

      ' NaN equals no value, so the first row is never taken for a duplicate.
      ForeX = Double.NaN
      ForeY = Double.NaN
      ForeZ = Double.NaN

      'Column0-Xに,1-Yに値が入っている場合、配列に格納する
      For rowindex As Short = 0 To DataGridView1.Rows.Count - 1
        If DataGridView1.Rows(rowindex).IsNewRow Then
          Continue For '編集中のセル(DatagridviewにNewRow)は処理を行わない。
        End If

        ''配列にする
        ReDim Preserve x(count), y(count), z(count)

        ''座標の数値確認
        XNumericCheck = IsNumeric(DataGridView1(XColumn, xlRow).Value)
        YNumericCheck = IsNumeric(DataGridView1(YColumn, xlRow).Value)
        If RadioButton2.Checked = True Then ZNumericCheck = IsNumeric(DataGridView1(ZColumn, xlRow).Value)

        ''座標(XY)値がnumeric
        If XNumericCheck = True And YNumericCheck = True Then
          If RadioButton2.Checked = True Then '3Dの場合zのnumeric確認
            If ZNumericCheck = True Then
            Else
              MsgBox("座標が未入力の点があります", MsgBoxStyle.Critical, "スケッチ作成ツール")
              Me.Visible = True
              Exit Sub
            End If
          End If
        Else
          MsgBox("座標が未入力の点があります", MsgBoxStyle.Critical, "スケッチ作成ツール")
          Me.Visible = True
          Exit Sub
        End If

        ' Only the previous kept point is compared: rows (1,2), (1,2), (3,4), (1,2) keep three
        ' points, because the last row repeats a point two steps back; in 2D the Z column is
        ' ignored.
        If RadioButton2.Checked = False Then
          ' Both sides of the comparison are scaled by 1/1000, because the API takes metres (12.5
          ' in the grid becomes 0.0125); a skipped row leaves count unchanged, so its array slot
          ' is reused.
          If DataGridView1(XColumn, xlRow).Value / 1000 = ForeX And _
             DataGridView1(YColumn, xlRow).Value / 1000 = ForeY Then
            '重複している行が存在した際には次の行を見に行く
            xlRow += 1
            Continue For
          Else
            '両方が重複していない時
            GoTo ChkEnd
          End If
        Else
          ''3D 3座標の値がすべて重複している時
          If DataGridView1(XColumn, xlRow).Value / 1000 = ForeX And _
             DataGridView1(YColumn, xlRow).Value / 1000 = ForeY And _
             DataGridView1(ZColumn, xlRow).Value / 1000 = ForeZ Then
            '重複している行が存在した際には次の行を見に行く
            xlRow += 1
            Continue For
          Else
            '両方が重複していない時
            GoTo ChkEnd
          End If
        End If
ChkEnd:
        ' The slot at count was made ready by the ReDim at the top of the pass; after a skipped
        ' row, the same slot is filled here by the next kept row.
        x(count) = CType(DataGridView1(XColumn, xlRow).Value, Double) / 1000
        y(count) = CType(DataGridView1(YColumn, xlRow).Value, Double) / 1000
        ForeX = x(count)
        ForeY = y(count)
        If RadioButton2.Checked = True Then
          z(count) = CType(DataGridView1(ZColumn, xlRow).Value, Double) / 1000
          ForeZ = z(count)
        End If
        xlRow += 1
        count += 1
      Next

      ' GyoCount keeps the number of points, while count becomes the last index, which is -1 when
      ' no row was kept.
      GyoCount = count
      count = count - 1

      If count < 0 Then
        MsgBox("値が入力されていません。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If

      '最前面に表示
      pid = swApplication.GetProcessID()

      ' The application's process is looked up by its id to get the main window title, which is
      ' then passed to ActivateWindow to bring that window forward.
      instance = System.Diagnostics.Process.GetProcessById(CType(pid, Integer))
      wintitle = instance.MainWindowTitle
      ActivateWindow(wintitle)

      If RadioButton1.Checked = True Then
        ' Selects the plane named 正面 and opens a sketch on it with InsertSketch(True); the check
        ' below repeats both steps once if no sketch became active.
        boolstatus = swModel.Extension.SelectByID2("正面", "PLANE", 0, 0, 0, False, 0, Nothing, Nothing)
        swModel.SketchManager.InsertSketch(True)

        ' //---- Check for active sketch ----
        swSketch = CType(swModel.GetActiveSketch2(), Sketch)
        If swSketch Is Nothing Then
          boolstatus = swModel.Extension.SelectByID2("正面", "PLANE", 0, 0, 0, False, 0, Nothing, Nothing)
          swModel.SketchManager.InsertSketch(True)
        End If

        While count >= 0
          ' Each point is created at a fixed spot and then moved to its coordinates; points are
          ' added from the last kept row back to the first, so with three points the indexes run
          ' 2, 1, 0.
          skPoint = swModel.SketchManager.CreatePoint(500, 500, 500)
          If skPoint Is Nothing Then
            MsgBox("スケッチが正しく作成されませんでした。", MsgBoxStyle.Critical, "スケッチ作成ツール")
            Me.Visible = True
            Exit Sub
          Else
            '座標の指定を行うと点間に線・円弧が引かれる
            skPoint.X = x(count)
            skPoint.Y = y(count)
          End If
          count -= 1
        End While

        swSketch = swModel.GetActiveSketch2()
        SketchPointArray = swSketch.GetSketchPoints2()
        ' GetSketchPoints2 returns the sketch's points as an array, so its upper bound + 1 is the
        ' count that is compared with GyoCount after the sketch is closed.
        PointCount = UBound(SketchPointArray) + 1

        ' Calling InsertSketch(True) again closes the open sketch.
        swModel.SketchManager.InsertSketch(True)
      ElseIf RadioButton2.Checked = True Then
        ' 3Dスケッチの場合
        swModel.ClearSelection2(True)
        ' A 3D sketch needs no plane, so the selection is cleared before it is opened, and
        ' Insert3DSketch(True) is called again after the points to close it.
        swModel.SketchManager.Insert3DSketch(True)
        While count >= 0
          ' Shrinking the arrays to count + 1 keeps indexes 0 to count, which are exactly the
          ' points still to be drawn.
          ReDim Preserve x(count), y(count), z(count)
          skPoint = swModel.SketchManager.CreatePoint(500, 500, 500)
          skPoint.X = x(count)
          skPoint.Y = y(count)
          skPoint.Z = z(count)
          count -= 1
        End While

        swSketch = swModel.GetActiveSketch2()
        SketchPointArray = swSketch.GetSketchPoints2()
        PointCount = UBound(SketchPointArray) + 1

        swModel.SketchManager.Insert3DSketch(True)
        boolstatus = swModel.Extension.SelectByID2("", "SKETCH", 0, 0, 0, False, 0, Nothing, Nothing)
      End If

      swModel.ViewZoomtofit2()
      ' A mismatch means the sketch holds a different number of points than the rows kept, for
      ' example three rows but two points.
      If PointCount <> GyoCount Then
        ' 入力する座標値よりスケッチに作成された点の個数が多い場合は、何か起こった。
        MsgBox("スケッチが正しく作成されませんでした。", MsgBoxStyle.Critical, "スケッチ作成ツール")
      Else
        MsgBox("スケッチの作成が完了しました。", MsgBoxStyle.OkOnly, "スケッチ作成ツール")
      End If

    Catch ex As Exception
      'スケッチが正しく作成できない条件が判明した場合は、ここから判定に入る
      MsgBox(ex.Message)
    Finally
      ' Runs on every exit from the Try, including the early Exit Sub paths: the form reappears,
      ' the selection is cleared, UserControl hands the application back to the user, and the
      ' counters are reset for the next run.
      Me.Visible = True
      swSketch = Nothing   '不要なオブジェクトの後処理
      If swModel IsNot Nothing Then swModel.ClearSelection()
      swApplication.UserControl = True
      count = 0
      PointCount = 0
    End Try


  End Sub

  ''' <summary>
  ''' Draws separate line segments between consecutive kept points, so n points give n - 1 segments,
  ''' in a 2D sketch on 正面 or in a 3D sketch; automatic sketch relations are switched off while
  ''' drawing and switched back on in Finally.
  ''' </summary>
  Private Sub Line()
    Try
      Me.Visible = False

      LineError = 0

      swModel = CType(swApplication.ActiveDoc, ModelDoc2)
      If swModel Is Nothing Then
        MsgBox("モデルのOpenに失敗しました。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If

      '  //---- Check for active sketch ----
      swSketch = CType(swModel.GetActiveSketch2(), Sketch)
      If Not swSketch Is Nothing Then
        MsgBox("スケッチが編集中です。" & vbCrLf & "編集状態を解除してから実行して下さい。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If

      '初期化
      xlRow = 0 'データグリッドのRowIndex初期化
      count = 0
      GyoCount = 0

      ForeX = Double.NaN
      ForeY = Double.NaN
      ForeZ = Double.NaN

      'Column0-Xに,1-Yに値が入っている場合、配列に格納する
      For rowindex As Short = 0 To DataGridView1.Rows.Count - 1
        If DataGridView1.Rows(rowindex).IsNewRow Then
          Continue For '編集中のセル(DatagridviewにNewRow)は処理を行わない。
        End If

        ''配列にする
        ReDim Preserve x(count), y(count), z(count)

        ''座標の数値確認
        XNumericCheck = IsNumeric(DataGridView1(XColumn, xlRow).Value)
        YNumericCheck = IsNumeric(DataGridView1(YColumn, xlRow).Value)
        If RadioButton2.Checked = True Then ZNumericCheck = IsNumeric(DataGridView1(ZColumn, xlRow).Value)

        ''座標(XY)値がnumeric
        If XNumericCheck = True And YNumericCheck = True Then
          If RadioButton2.Checked = True Then '3Dの場合zのnumeric確認
            If ZNumericCheck = True Then
            Else
              MsgBox("座標が未入力の点があります", MsgBoxStyle.Critical, "スケッチ作成ツール")
              Me.Visible = True
              Exit Sub
            End If
          End If
        Else
          MsgBox("座標が未入力の点があります", MsgBoxStyle.Critical, "スケッチ作成ツール")
          Me.Visible = True
          Exit Sub
        End If

        ' Here the slot is filled before the duplicate test; a skipped row does not advance count,
        ' so the next kept row overwrites the slot.
        x(count) = CType(DataGridView1(XColumn, xlRow).Value, Double) / 1000
        y(count) = CType(DataGridView1(YColumn, xlRow).Value, Double) / 1000
        If RadioButton2.Checked = True Then
          z(count) = CType(DataGridView1(ZColumn, xlRow).Value, Double) / 1000
        End If

        If RadioButton2.Checked = False Then
          'X座標、Y座標全て重複
          If DataGridView1(XColumn, xlRow).Value / 1000 = ForeX _
             And DataGridView1(YColumn, xlRow).Value / 1000 = ForeY Then
            '重複している行が存在した際には次の行を見に行く
            xlRow += 1
            Continue For
          Else
            '強制的にIFを抜ける
            GoTo ChkEnd
          End If
        Else
          'X、Y、Z3座標全て重複
          If DataGridView1(XColumn, xlRow).Value / 1000 = ForeX _
             And DataGridView1(YColumn, xlRow).Value / 1000 = ForeY _
             And DataGridView1(ZColumn, xlRow).Value / 1000 = ForeZ Then
            '重複している行が存在した際には次の行を見に行く
            xlRow += 1
            Continue For
          Else
            '強制的にIFを抜ける
            GoTo ChkEnd
          End If
        End If
ChkEnd:
        ForeX = x(count)
        ForeY = y(count)
        If RadioButton2.Checked = True Then
          ForeZ = z(count)
        End If

        xlRow += 1
        count += 1
      Next

      GyoCount = count
      count = count - 1

      ' Segments need at least two kept points; count is the last index, so count < 1 means fewer
      ' than two.
      If count < 1 Then
        MsgBox("直線・スプラインを作成するには2組以上の座標値が必要です。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If

      '最前面に表示
      pid = swApplication.GetProcessID()
      instance = System.Diagnostics.Process.GetProcessById(CType(pid, Integer))
      wintitle = instance.MainWindowTitle
      ActivateWindow(wintitle)

      If RadioButton1.Checked = True Then
        '2Dスケッチ作成
        boolstatus = swModel.Extension.SelectByID2("正面", "PLANE", 0, 0, 0, False, 0, Nothing, Nothing)
        swModel.SketchManager.InsertSketch(True)

        '２回目移行エラー対策　Verの違い？
        swSketch = CType(swModel.GetActiveSketch2(), Sketch)
        If swSketch Is Nothing Then
          boolstatus = swModel.Extension.SelectByID2("正面", "PLANE", 0, 0, 0, False, 0, Nothing, Nothing)
          swModel.SketchManager.InsertSketch(True)
        End If
        '線拘束自動追加エラー対策
        If swApplication.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchAutoRelations) = True Then
          'ユーザー設定のスケッチ拘束自動追加を否に
          SnapOff = 1
          ' SnapOff = 1 records that this routine switched automatic relations off, so Finally
          ' switches them back on, whichever way the routine ends.
          swApplication.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchAutoRelations, False)
        End If

        ' Each pass draws from point count to point count - 1: with points 0, 1, 2 the loop draws
        ' 2→1, then 1→0, and stops when count reaches 0.
        While count > 0
          skLine = CType(swModel.SketchManager.CreateLine(x(count), y(count), z(count), x(count - 1), y(count - 1), z(count - 1)), SketchLine)
          ' SketchAddConstraints("sgFIXED") adds a fixed relation, and SketchConstraintsDelAll
          ' then deletes all relations in the open sketch, so the segments are left without
          ' relations.
          swModel.SketchAddConstraints("sgFIXED")

          '↑ここで表示された拘束を解除する
          swModel.SketchConstraintsDelAll()
          ' A failed segment closes the sketch before the routine stops, so the segments drawn so
          ' far stay in it.
          If skLine Is Nothing Then
            swModel.SketchManager.InsertSketch(True)
            MsgBox("スケッチが正しく作成されませんでした。", MsgBoxStyle.Critical, "スケッチ作成ツール")
            Me.Visible = True
            Exit Sub
          End If
          count -= 1
        End While

        ' The sketch is closed, reopened with EditSketch so that ActiveSketch can be read, and
        ' then closed again.
        swModel.SketchManager.InsertSketch(True)
        swModel.EditSketch()

        swSketch = swModel.SketchManager.ActiveSketch
        swModel.SketchManager.InsertSketch(True)

      ElseIf RadioButton2.Checked = True Then
        '3Dスケッチ
        swModel.ClearSelection2(True)
        swModel.SketchManager.Insert3DSketch(True)
        '線拘束自動追加エラー対策
        If swApplication.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchAutoRelations) = True Then
          'ユーザー設定のスケッチ拘束自動追加を否に
          SnapOff = 1
          swApplication.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchAutoRelations, False)
        End If

        While count > 0
          ' As in Sketch, shrinking the arrays keeps indexes 0 to count, which are the points
          ' still needed by the remaining segments.
          ReDim Preserve x(count), y(count), z(count)
          skLine = CType(swModel.SketchManager.CreateLine(x(count), y(count), z(count), x(count - 1), y(count - 1), z(count - 1)), SketchLine)
          swModel.SketchAddConstraints("sgFIXED")

          '↑ここで表示された拘束を解除する
          swModel.SketchConstraintsDelAll()
          If skLine Is Nothing Then
            swModel.SketchManager.Insert3DSketch(True)
            MsgBox("スケッチが正しく作成されませんでした。", MsgBoxStyle.Critical, "スケッチ作成ツール")
            Me.Visible = True
            Exit Sub
          Else
            swModel.SketchConstraintsDelAll()
          End If
          count -= 1
        End While

        swSketch = CType(swModel.GetActiveSketch2(), Sketch)
        SketchPointArray = swSketch.GetSketchPoints2()
        PointCount = UBound(SketchPointArray) + 1
        swModel.SketchManager.Insert3DSketch(True)

        boolstatus = swModel.Extension.SelectByID2("", "SKETCH", 0, 0, 0, False, 0, Nothing, Nothing)

      End If

      '最前面に表示
      pid = swApplication.GetProcessID()
      ' The application window is brought forward again once drawing is done.
      instance = System.Diagnostics.Process.GetProcessById(CType(pid, Integer))
      wintitle = instance.MainWindowTitle
      ActivateWindow(wintitle)

      swModel.ViewZoomtofit2()
      ' メニュー機能のLineについては、省略処理に伴い一部エラー検知ができません。
      ' エラーが発生する人は「1行」にして作成する方法で。
      If LineError > 0 Then
        MsgBox("スケッチが正しく作成されませんでした。", MsgBoxStyle.Critical, "スケッチ作成ツール")
      Else
        MsgBox("スケッチの作成が完了しました。", MsgBoxStyle.OkOnly, "スケッチ作成ツール")
      End If

    Catch ex As Exception
      'スケッチが正しく作成できない条件が判明した場合は、ここから判定に入る
      MsgBox(ex.Message)
    Finally
      Me.Visible = True
      swSketch = Nothing   '不要なオブジェクトの後処理
      If swModel IsNot Nothing Then swModel.ClearSelection()
      swApplication.UserControl = True
      'Swをいじる前に勝手にスナップがオフにされたらオンに戻す
      If SnapOff = 1 Then
        swApplication.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchAutoRelations, True)
      End If
      ' SnapOff is cleared so that the next run decides afresh from the user's current preference.
      SnapOff = 0
      count = 0
      LineError = 0
    End Try
  End Sub

  ''' <summary>
  ''' Draws one spline through the kept points. Their coordinates are packed as x, y, z triples into
  ''' Points, starting with the last kept point, and passed to CreateSpline in either a 2D sketch on
  ''' 正面 (z = 0) or a 3D sketch.
  ''' </summary>
  Private Sub PLine()

    Try
      Me.Visible = False

      ' This local hides the form's swModel field inside the Try block; the Finally block is
      ' outside its scope and works on the field instead.
      Dim swModel As ModelDoc2

      swModel = CType(swApplication.ActiveDoc, ModelDoc2)
      If swModel Is Nothing Then
        MsgBox("モデルのOpenに失敗しました。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If

      '  //---- Check for active sketch ----
      swSketch = CType(swModel.GetActiveSketch2(), Sketch)
      If Not swSketch Is Nothing Then
        MsgBox("スケッチが編集中です。" & vbCrLf & "編集状態を解除してから実行して下さい。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If

      '初期化
      xlRow = 0 'データグリッドのRowIndex初期化
      count = 0

      ForeX = Double.NaN
      ForeY = Double.NaN
      ForeZ = Double.NaN

      'Column0-Xに,1-Yに値が入っている場合、配列に格納する
      For rowindex As Short = 0 To DataGridView1.Rows.Count - 1
        If DataGridView1.Rows(rowindex).IsNewRow Then
          Continue For '編集中のセル(DatagridviewにNewRow)は処理を行わない。
        End If

        ''座標の数値確認
        XNumericCheck = IsNumeric(DataGridView1(XColumn, xlRow).Value)
        YNumericCheck = IsNumeric(DataGridView1(YColumn, xlRow).Value)
        If RadioButton2.Checked = True Then ZNumericCheck = IsNumeric(DataGridView1(ZColumn, xlRow).Value)

        ''座標(XY)値がnumeric
        If XNumericCheck = True And YNumericCheck = True Then
          If RadioButton2.Checked = True Then '3Dの場合zのnumeric確認
            If ZNumericCheck = True Then
            Else
              MsgBox("座標が未入力の点があります", MsgBoxStyle.Critical, "スケッチ作成ツール")
              Me.Visible = True
              Exit Sub
            End If
          End If
        Else
          MsgBox("座標が未入力の点があります", MsgBoxStyle.Critical, "スケッチ作成ツール")
          Me.Visible = True
          Exit Sub
        End If

        ''配列にする
        ReDim Preserve x(count), y(count), z(count)

        ' The point is stored before the duplicate test, and a skipped row leaves count unchanged,
        ' so the next kept row overwrites the slot.
        x(count) = CType(DataGridView1(XColumn, xlRow).Value, Double) / 1000
        y(count) = CType(DataGridView1(YColumn, xlRow).Value, Double) / 1000
        If RadioButton2.Checked = True Then
          z(count) = CType(DataGridView1(ZColumn, xlRow).Value, Double) / 1000
        End If

        If RadioButton2.Checked = False Then
          'X座標、Y座標全て重複
          If DataGridView1(XColumn, xlRow).Value / 1000 = ForeX _
             And DataGridView1(YColumn, xlRow).Value / 1000 = ForeY Then
            '重複している行が存在した際には次の行を見に行く
            xlRow += 1
            Continue For
          Else
            '強制的にIFを抜ける
            GoTo ChkEnd
          End If
        Else
          'X、Y、Z3座標全て重複
          If DataGridView1(XColumn, xlRow).Value / 1000 = ForeX _
             And DataGridView1(YColumn, xlRow).Value / 1000 = ForeY _
             And DataGridView1(ZColumn, xlRow).Value / 1000 = ForeZ Then
            '重複している行が存在した際には次の行を見に行く
            xlRow += 1
            Continue For
          Else
            '強制的にIFを抜ける
            GoTo ChkEnd
          End If
        End If
ChkEnd:
        ForeX = x(count)
        ForeY = y(count)
        ' ForeZ is also set in 2D, but only the 3D comparison reads it.
        ForeZ = z(count)

        xlRow += 1
        count += 1
      Next

      count = count - 1

      If count < 1 Then
        MsgBox("直線・スプラインを作成するには2組以上の座標値が必要です", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Me.Visible = True
        Exit Sub
      End If


      'スケッチ作成　Spline
      '最前面に表示
      pid = swApplication.GetProcessID()

      instance = System.Diagnostics.Process.GetProcessById(CType(pid, Integer))
      wintitle = instance.MainWindowTitle
      ActivateWindow(wintitle)

      If RadioButton1.Checked = True Then
        swModel.Extension.SelectByID2("正面", "PLANE", 0, 0, 0, False, 0, Nothing, 0)
        swModel.SketchManager.InsertSketch(True)

        ' //---- Check for active sketch ----
        swSketch = CType(swModel.GetActiveSketch2(), Sketch)
        If swSketch Is Nothing Then
          swModel.Extension.SelectByID2("正面", "PLANE", 0, 0, 0, False, 0, Nothing, 0)
          swModel.SketchManager.InsertSketch(True)
        End If

        XCount = 0
        ' The array holds three values per point: with count = 2 (three points), MaxCount is 8,
        ' the loop fills indexes 0–2, 3–5 and 6–8, and count ends at -1.
        MaxCount = (count + 1) * 3 - 1
        ReDim Preserve Points(MaxCount)

        While MaxCount > XCount
          Points(XCount) = x(count)
          Points(XCount + 1) = y(count)
          ' In 2D each Z is 0, so the spline lies in the sketch plane.
          Points(XCount + 2) = 0
          XCount = XCount + 3
          count = count - 1
        End While

        ' PointArray is an untyped field that carries the Double array into CreateSpline.
        PointArray = Points
        skSegment = swModel.SketchManager.CreateSpline(PointArray)
      ElseIf RadioButton2.Checked = True Then
        swModel.ClearSelection2(True)
        swModel.SketchManager.Insert3DSketch(True)
        MaxCount = (count + 1) * 3 - 1
        XCount = 0
        ReDim Preserve Points(MaxCount)

        While MaxCount > XCount
          Points(XCount) = x(count)
          Points(XCount + 1) = y(count)
          Points(XCount + 2) = z(count)
          XCount = XCount + 3
          count = count - 1
        End While

        PointArray = Points
        skSegment = swModel.SketchManager.CreateSpline(PointArray)
      End If

      ' When no spline is created, the message is shown and then the open sketch is closed with
      ' the call that matches the 2D or 3D choice.
      If skSegment Is Nothing Then
        MsgBox("描画できません。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        If RadioButton1.Checked = True Then
          swModel.SketchManager.InsertSketch(True)
        Else
          swModel.SketchManager.Insert3DSketch(True)
        End If
      Else
        swSketch = CType(swModel.GetActiveSketch2(), Sketch)
        SketchPointArray = swSketch.GetSketchPoints2()
        PointCount = UBound(SketchPointArray) + 1

        If RadioButton1.Checked = True Then
          swModel.SketchManager.InsertSketch(True)
        Else
          swModel.SketchManager.Insert3DSketch(True)
        End If
        swModel.ViewZoomtofit2()
        MsgBox("スケッチの作成が完了しました。", MsgBoxStyle.OkOnly, "スケッチ作成ツール")
      End If

    Catch ex As Exception
      MsgBox("エラーが発生しました。" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "スケッチ作成ツール")
    Finally
      Me.Visible = True
      swSketch = Nothing   '不要なオブジェクトの後処理
      ' The document is read again from swApplication, because the local declared in the Try block
      ' is out of scope here; the result lands in the form's field.
      swModel = swApplication.ActiveDoc
      If swModel IsNot Nothing Then
        swModel.ClearSelection()
        swModel.ClearSelection2(True)
      End If
      swApplication.UserControl = True
      count = 0
    End Try
  End Sub

  ''' <summary>
  ''' Inserts one empty row above each selected row. The indexes are sorted ascending and shifted by
  ''' the number of rows already inserted: selected rows 2 and 5 give inserts at 2 and 6, where the
  ''' old row 5 sits after the first insert. Any exception is swallowed.
  ''' </summary>
  Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
    Try
      If DataGridView1.SelectedRows.Count = 0 Then
        MsgBox("行を選択してください。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Exit Sub
      End If

      Dim rowindex As Integer = 0
      Dim addIndex() As Integer
      '                       データグリッドのIndex
      For Each r As DataGridViewRow In DataGridView1.SelectedRows
        '選択された行の番号を調べてaddIndexの配列に格納する
        ReDim Preserve addIndex(rowindex)
        addIndex(rowindex) = r.Index
        rowindex += 1
      Next

      '小さい順に並び替える
      Array.Sort(Of Integer)(addIndex)

      Dim Index As Integer = 0

      For i As Integer = 0 To UBound(addIndex)
        DataGridView1.Rows.Insert(addIndex(i) + Index)
        Index += 1
      Next

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Removes the selected rows. The indexes are sorted ascending and shifted down by the number
  ''' already removed: selected rows 2 and 5 give removals at 2 and 4, since row 5 moves to 4 after
  ''' the first removal. Any exception is swallowed, and rows already removed stay removed.
  ''' </summary>
  Private Sub DelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelToolStripMenuItem.Click
    Try
      If DataGridView1.SelectedRows.Count = 0 Then
        MsgBox("行を選択してください。", MsgBoxStyle.Critical, "スケッチ作成ツール")
        Exit Sub
      End If

      Dim rowindex As Integer = 0
      Dim delIndex() As Integer
      '                       データグリッドのIndex
      For Each r As DataGridViewRow In DataGridView1.SelectedRows
        '選択された行の番号を調べてdelIndexの配列に格納する
        ReDim Preserve delIndex(rowindex)
        delIndex(rowindex) = r.Index
        rowindex += 1
      Next

      '小さい順に並び替える
      Array.Sort(Of Integer)(delIndex)

      Dim Removeindex As Integer = 0

      For i As Integer = 0 To UBound(delIndex)
        '行を削除するたびに変わるIndexを見た修正
        DataGridView1.Rows.RemoveAt(delIndex(i) + Removeindex)
        'RowRemoveでDataGridViewRowCollectionのindexが、即時変更⇒再配置されるため、
        'Indexの再調整を行う(引いて行かないと逆側の行を削除してしまう)
        Removeindex -= 1
      Next

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Opens ContextMenuStrip1 at the cursor position on a right-click on a row header.
  ''' </summary>
  Private Sub DataGridView1_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.RowHeaderMouseClick
    If e.Button = MouseButtons.Right Then
      'コンテキストメニューを表示する
      ContextMenuStrip1.Show(Cursor.Position)
    End If
  End Sub

  ''' <summary>
  ''' The same for Mono's grid, which raises MouseClick but not RowHeaderMouseClick.
  ''' </summary>
  Private Sub DataGridView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseClick
    ' The Visible check stops a second Show when RowHeaderMouseClick has already opened the menu
    ' for the same click; HitTest limits the menu to the row header area.
    If e.Button = MouseButtons.Right AndAlso Not ContextMenuStrip1.Visible AndAlso DataGridView1.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.RowHeader Then
      ContextMenuStrip1.Show(Cursor.Position)
    End If
  End Sub

End Class
