<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CreateSketchForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.RadioButton5 = New RalleNia.RadioButtonEx()
    Me.RadioButton4 = New RalleNia.RadioButtonEx()
    Me.RadioButton3 = New RalleNia.RadioButtonEx()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.RadioButton2 = New RalleNia.RadioButtonEx()
    Me.RadioButton1 = New RalleNia.RadioButtonEx()
    Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.DelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DataGridView1 = New System.Windows.Forms.DataGridView()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
    Me.Button4 = New RalleNia.ButtonEx()
    Me.Button1 = New RalleNia.ButtonEx()
    Me.Button2 = New RalleNia.ButtonEx()
    Me.Button3 = New RalleNia.ButtonEx()
    Me.Label1 = New RalleNia.LabelEx()
    Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox1.SuspendLayout()
    Me.ContextMenuStrip1.SuspendLayout()
    CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.RadioButton5)
    Me.GroupBox2.Controls.Add(Me.RadioButton4)
    Me.GroupBox2.Controls.Add(Me.RadioButton3)
    Me.GroupBox2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.GroupBox2.Location = New System.Drawing.Point(388, 161)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(113, 108)
    Me.GroupBox2.TabIndex = 4
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "エンティティ"
    '
    'RadioButton5
    '
    Me.RadioButton5.AutoSize = True
    Me.RadioButton5.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.RadioButton5.Location = New System.Drawing.Point(16, 73)
    Me.RadioButton5.Name = "RadioButton5"
    Me.RadioButton5.Size = New System.Drawing.Size(74, 21)
    Me.RadioButton5.TabIndex = 2
    Me.RadioButton5.Text = "スプライン"
    Me.RadioButton5.UseVisualStyleBackColor = True
    '
    'RadioButton4
    '
    Me.RadioButton4.AutoSize = True
    Me.RadioButton4.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.RadioButton4.Location = New System.Drawing.Point(16, 48)
    Me.RadioButton4.Name = "RadioButton4"
    Me.RadioButton4.Size = New System.Drawing.Size(52, 21)
    Me.RadioButton4.TabIndex = 1
    Me.RadioButton4.Text = "直線"
    Me.RadioButton4.UseVisualStyleBackColor = True
    '
    'RadioButton3
    '
    Me.RadioButton3.AutoSize = True
    Me.RadioButton3.Checked = True
    Me.RadioButton3.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.RadioButton3.Location = New System.Drawing.Point(16, 23)
    Me.RadioButton3.Name = "RadioButton3"
    Me.RadioButton3.Size = New System.Drawing.Size(39, 21)
    Me.RadioButton3.TabIndex = 0
    Me.RadioButton3.TabStop = True
    Me.RadioButton3.Text = "点"
    Me.RadioButton3.UseVisualStyleBackColor = True
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.RadioButton2)
    Me.GroupBox1.Controls.Add(Me.RadioButton1)
    Me.GroupBox1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.GroupBox1.Location = New System.Drawing.Point(388, 59)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(113, 86)
    Me.GroupBox1.TabIndex = 3
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "スケッチ選択"
    '
    'RadioButton2
    '
    Me.RadioButton2.AutoSize = True
    Me.RadioButton2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.RadioButton2.Location = New System.Drawing.Point(16, 56)
    Me.RadioButton2.Name = "RadioButton2"
    Me.RadioButton2.Size = New System.Drawing.Size(81, 21)
    Me.RadioButton2.TabIndex = 1
    Me.RadioButton2.Text = "3Dスケッチ"
    Me.RadioButton2.UseVisualStyleBackColor = True
    '
    'RadioButton1
    '
    Me.RadioButton1.AutoSize = True
    Me.RadioButton1.Checked = True
    Me.RadioButton1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.RadioButton1.Location = New System.Drawing.Point(16, 28)
    Me.RadioButton1.Name = "RadioButton1"
    Me.RadioButton1.Size = New System.Drawing.Size(81, 21)
    Me.RadioButton1.TabIndex = 0
    Me.RadioButton1.TabStop = True
    Me.RadioButton1.Text = "2Dスケッチ"
    Me.RadioButton1.UseVisualStyleBackColor = True
    '
    'AddToolStripMenuItem
    '
    Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
    Me.AddToolStripMenuItem.Size = New System.Drawing.Size(98, 22)
    Me.AddToolStripMenuItem.Text = "挿入"
    '
    'ContextMenuStrip1
    '
    Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.DelToolStripMenuItem})
    Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
    Me.ContextMenuStrip1.Size = New System.Drawing.Size(99, 48)
    '
    'DelToolStripMenuItem
    '
    Me.DelToolStripMenuItem.Name = "DelToolStripMenuItem"
    Me.DelToolStripMenuItem.Size = New System.Drawing.Size(98, 22)
    Me.DelToolStripMenuItem.Text = "削除"
    '
    'DataGridView1
    '
    DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
    Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle2
    Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
    Me.DataGridView1.Location = New System.Drawing.Point(15, 59)
    Me.DataGridView1.Name = "DataGridView1"
    Me.DataGridView1.RowHeadersWidth = 20
    Me.DataGridView1.RowTemplate.Height = 21
    Me.DataGridView1.Size = New System.Drawing.Size(367, 348)
    Me.DataGridView1.TabIndex = 2
    '
    'TextBox1
    '
    Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TextBox1.Enabled = False
    Me.TextBox1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.TextBox1.Location = New System.Drawing.Point(82, 17)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(383, 25)
    Me.TextBox1.TabIndex = 0
    '
    'OpenFileDialog1
    '
    Me.OpenFileDialog1.FileName = "OpenFileDialog1"
    '
    'Button4
    '
    Me.Button4.FlatAppearance.BorderColor = System.Drawing.Color.Silver
    Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.Button4.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Button4.Location = New System.Drawing.Point(388, 275)
    Me.Button4.Name = "Button4"
    Me.Button4.Size = New System.Drawing.Size(111, 30)
    Me.Button4.TabIndex = 5
    Me.Button4.Text = "CSV出力"
    Me.Button4.UseVisualStyleBackColor = True
    '
    'Button1
    '
    Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.Silver
    Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.Button1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Button1.Location = New System.Drawing.Point(388, 341)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(111, 30)
    Me.Button1.TabIndex = 6
    Me.Button1.Text = "実行"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'Button2
    '
    Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.Silver
    Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.Button2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Button2.Location = New System.Drawing.Point(388, 377)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(111, 30)
    Me.Button2.TabIndex = 7
    Me.Button2.Text = "閉じる"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'Button3
    '
    Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.Silver
    Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.Button3.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Button3.Location = New System.Drawing.Point(471, 17)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(28, 23)
    Me.Button3.TabIndex = 1
    Me.Button3.Text = "..."
    Me.Button3.UseVisualStyleBackColor = True
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Label1.Location = New System.Drawing.Point(12, 20)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(58, 17)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "ファイル名"
    '
    'Column1
    '
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.Column1.DefaultCellStyle = DataGridViewCellStyle3
    Me.Column1.HeaderText = "X座標"
    Me.Column1.MaxInputLength = 20
    Me.Column1.Name = "Column1"
    Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    Me.Column1.Width = 110
    '
    'Column2
    '
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.Column2.DefaultCellStyle = DataGridViewCellStyle4
    Me.Column2.HeaderText = "Y座標"
    Me.Column2.MaxInputLength = 20
    Me.Column2.Name = "Column2"
    Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    Me.Column2.Width = 110
    '
    'Column3
    '
    DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.Column3.DefaultCellStyle = DataGridViewCellStyle5
    Me.Column3.HeaderText = "Z座標"
    Me.Column3.MaxInputLength = 20
    Me.Column3.Name = "Column3"
    Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    Me.Column3.Width = 110
    '
    'CreateSketchForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(511, 419)
    Me.Controls.Add(Me.Button4)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.Button3)
    Me.Controls.Add(Me.DataGridView1)
    Me.Controls.Add(Me.TextBox1)
    Me.Controls.Add(Me.Label1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "CreateSketchForm"
    Me.ShowIcon = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "スケッチ作成ツール"
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.ContextMenuStrip1.ResumeLayout(False)
    CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents DelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
  Friend WithEvents Button4 As ButtonEx
  Friend WithEvents RadioButton5 As RadioButtonEx
  Friend WithEvents RadioButton4 As RadioButtonEx
  Friend WithEvents RadioButton3 As RadioButtonEx
  Friend WithEvents RadioButton2 As RadioButtonEx
  Friend WithEvents RadioButton1 As RadioButtonEx
  Friend WithEvents Button1 As ButtonEx
  Friend WithEvents Button2 As ButtonEx
  Friend WithEvents Button3 As ButtonEx
  Friend WithEvents Label1 As LabelEx
  Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
