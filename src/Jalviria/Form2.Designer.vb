Namespace Jalviria
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form2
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

    'メモ：以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label = New System.Windows.Forms.Label()
        Me.Menu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.メモ新規MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.メモ編集MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.メモ削除MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.メモ複製MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.チェッククリアMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.画像削除MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.作成日表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Border1 = New System.Windows.Forms.ToolStripSeparator()
        Me.コピーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピー1MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピー2MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピーLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.Border2 = New System.Windows.Forms.ToolStripSeparator()
        Me.整列停止MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.前面表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.タスクバーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Border3 = New System.Windows.Forms.ToolStripSeparator()
        Me.次のメモへMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.前のメモへMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Border4 = New System.Windows.Forms.ToolStripSeparator()
        Me.設定MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.フォントMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.トレイMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Border5 = New System.Windows.Forms.ToolStripSeparator()
        Me.この幅MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.上限MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.下限MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Border6 = New System.Windows.Forms.ToolStripSeparator()
        Me.下整列MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.右整列MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.強制整列MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Menu1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label
        '
        Me.Label.AllowDrop = True
        Me.Label.AutoSize = True
        Me.Label.BackColor = System.Drawing.Color.PaleTurquoise
        Me.Label.ContextMenuStrip = Me.Menu1
        Me.Label.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label.Location = New System.Drawing.Point(2, 2)
        Me.Label.Margin = New System.Windows.Forms.Padding(0)
        Me.Label.MinimumSize = New System.Drawing.Size(40, 0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(40, 15)
        Me.Label.TabIndex = 0
        Me.Label.UseMnemonic = False
        '
        'Menu1
        '
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.メモ新規MI, Me.メモ編集MI, Me.メモ削除MI, Me.メモ複製MI, Me.チェッククリアMI, Me.画像削除MI, Me.作成日表示MI, Me.Border1, Me.コピーMI, Me.コピー1MI, Me.コピー2MI, Me.コピーLine, Me.Border2, Me.整列停止MI, Me.前面表示MI, Me.タスクバーMI, Me.Border3, Me.次のメモへMI, Me.前のメモへMI, Me.Border4, Me.設定MI})
        Me.Menu1.Name = "ContextMenuStrip1"
        Me.Menu1.Size = New System.Drawing.Size(153, 402)
        '
        'メモ新規MI
        '
        Me.メモ新規MI.Name = "メモ新規MI"
        Me.メモ新規MI.Size = New System.Drawing.Size(152, 22)
        Me.メモ新規MI.Text = "新規作成"
        '
        'メモ編集MI
        '
        Me.メモ編集MI.Name = "メモ編集MI"
        Me.メモ編集MI.Size = New System.Drawing.Size(152, 22)
        Me.メモ編集MI.Text = "編集"
        '
        'メモ削除MI
        '
        Me.メモ削除MI.Name = "メモ削除MI"
        Me.メモ削除MI.Size = New System.Drawing.Size(152, 22)
        Me.メモ削除MI.Text = "削除"
        '
        'メモ複製MI
        '
        Me.メモ複製MI.Name = "メモ複製MI"
        Me.メモ複製MI.Size = New System.Drawing.Size(152, 22)
        Me.メモ複製MI.Text = "複製"
        '
        'チェッククリアMI
        '
        Me.チェッククリアMI.Name = "チェッククリアMI"
        Me.チェッククリアMI.Size = New System.Drawing.Size(152, 22)
        Me.チェッククリアMI.Text = "☑のクリア"
        '
        '画像削除MI
        '
        Me.画像削除MI.Name = "画像削除MI"
        Me.画像削除MI.Size = New System.Drawing.Size(152, 22)
        Me.画像削除MI.Text = "画像の削除"
        '
        '作成日表示MI
        '
        Me.作成日表示MI.Name = "作成日表示MI"
        Me.作成日表示MI.Size = New System.Drawing.Size(152, 22)
        Me.作成日表示MI.Text = "作成日の表示"
        '
        'Border1
        '
        Me.Border1.Name = "Border1"
        Me.Border1.Size = New System.Drawing.Size(149, 6)
        '
        'コピーMI
        '
        Me.コピーMI.Name = "コピーMI"
        Me.コピーMI.Size = New System.Drawing.Size(152, 22)
        Me.コピーMI.Text = "コピー"
        '
        'コピー1MI
        '
        Me.コピー1MI.Name = "コピー1MI"
        Me.コピー1MI.Size = New System.Drawing.Size(152, 22)
        Me.コピー1MI.Text = "コピー (1)"
        '
        'コピー2MI
        '
        Me.コピー2MI.Name = "コピー2MI"
        Me.コピー2MI.Size = New System.Drawing.Size(152, 22)
        Me.コピー2MI.Text = "コピー (2)"
        '
        'コピーLine
        '
        Me.コピーLine.Name = "コピーLine"
        Me.コピーLine.Size = New System.Drawing.Size(152, 22)
        Me.コピーLine.Text = "コピー (この行)"
        '
        'Border2
        '
        Me.Border2.Name = "Border2"
        Me.Border2.Size = New System.Drawing.Size(149, 6)
        '
        '整列停止MI
        '
        Me.整列停止MI.CheckOnClick = True
        Me.整列停止MI.Name = "整列停止MI"
        Me.整列停止MI.Size = New System.Drawing.Size(152, 22)
        Me.整列停止MI.Text = "整列しない"
        '
        '前面表示MI
        '
        Me.前面表示MI.Name = "前面表示MI"
        Me.前面表示MI.Size = New System.Drawing.Size(152, 22)
        Me.前面表示MI.Text = "常に手前に表示"
        '
        'タスクバーMI
        '
        Me.タスクバーMI.Name = "タスクバーMI"
        Me.タスクバーMI.Size = New System.Drawing.Size(152, 22)
        Me.タスクバーMI.Text = "タスクバーに表示"
        '
        'Border3
        '
        Me.Border3.Name = "Border3"
        Me.Border3.Size = New System.Drawing.Size(149, 6)
        '
        '次のメモへMI
        '
        Me.次のメモへMI.Name = "次のメモへMI"
        Me.次のメモへMI.Size = New System.Drawing.Size(152, 22)
        Me.次のメモへMI.Text = "次のメモへ移動"
        '
        '前のメモへMI
        '
        Me.前のメモへMI.Name = "前のメモへMI"
        Me.前のメモへMI.Size = New System.Drawing.Size(152, 22)
        Me.前のメモへMI.Text = "前のメモへ移動"
        '
        'Border4
        '
        Me.Border4.Name = "Border4"
        Me.Border4.Size = New System.Drawing.Size(149, 6)
        '
        '設定MI
        '
        Me.設定MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.フォントMI, Me.トレイMI, Me.Border5, Me.この幅MI, Me.上限MI, Me.下限MI, Me.Border6, Me.下整列MI, Me.右整列MI, Me.強制整列MI})
        Me.設定MI.Name = "設定MI"
        Me.設定MI.Size = New System.Drawing.Size(152, 22)
        Me.設定MI.Text = "設定と整列"
        '
        'フォントMI
        '
        Me.フォントMI.Name = "フォントMI"
        Me.フォントMI.Size = New System.Drawing.Size(180, 22)
        Me.フォントMI.Text = "フォント"
        '
        'トレイMI
        '
        Me.トレイMI.Name = "トレイMI"
        Me.トレイMI.Size = New System.Drawing.Size(180, 22)
        Me.トレイMI.Text = "ｱｲｺﾝ再表示"
        '
        'Border5
        '
        Me.Border5.Name = "Border5"
        Me.Border5.Size = New System.Drawing.Size(177, 6)
        '
        'この幅MI
        '
        Me.この幅MI.Name = "この幅MI"
        Me.この幅MI.Size = New System.Drawing.Size(180, 22)
        Me.この幅MI.Text = "この幅で"
        '
        '上限MI
        '
        Me.上限MI.Name = "上限MI"
        Me.上限MI.Size = New System.Drawing.Size(180, 22)
        Me.上限MI.Text = "この高さから"
        '
        '下限MI
        '
        Me.下限MI.Name = "下限MI"
        Me.下限MI.Size = New System.Drawing.Size(180, 22)
        Me.下限MI.Text = "この下まで"
        '
        'Border6
        '
        Me.Border6.Name = "Border6"
        Me.Border6.Size = New System.Drawing.Size(177, 6)
        '
        '下整列MI
        '
        Me.下整列MI.Name = "下整列MI"
        Me.下整列MI.Size = New System.Drawing.Size(180, 22)
        Me.下整列MI.Text = "この下を整列"
        '
        '右整列MI
        '
        Me.右整列MI.Name = "右整列MI"
        Me.右整列MI.Size = New System.Drawing.Size(180, 22)
        Me.右整列MI.Text = "この右を整列"
        '
        '強制整列MI
        '
        Me.強制整列MI.Name = "強制整列MI"
        Me.強制整列MI.Size = New System.Drawing.Size(180, 22)
        Me.強制整列MI.Text = "強制整列"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.LightCyan
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(44, 4)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.LightCyan
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(4, 20)
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.LightBlue
        Me.PictureBox3.Location = New System.Drawing.Point(40, 0)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(4, 20)
        Me.PictureBox3.TabIndex = 3
        Me.PictureBox3.TabStop = False
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.LightBlue
        Me.ClientSize = New System.Drawing.Size(44, 21)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "Form2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Form2"
        Me.Menu1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Menu1 As ContextMenuStrip
    Friend WithEvents メモ新規MI As ToolStripMenuItem
    Friend WithEvents メモ削除MI As ToolStripMenuItem
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Border1 As ToolStripSeparator
    Friend WithEvents Border4 As ToolStripSeparator
    Friend WithEvents 作成日表示MI As ToolStripMenuItem
    Friend WithEvents コピーMI As ToolStripMenuItem
    Friend WithEvents コピー1MI As ToolStripMenuItem
    Friend WithEvents コピー2MI As ToolStripMenuItem
    Friend WithEvents コピーLine As ToolStripMenuItem
    Friend WithEvents Border2 As ToolStripSeparator
    Friend WithEvents メモ編集MI As ToolStripMenuItem
    Friend WithEvents メモ複製MI As ToolStripMenuItem
    Friend WithEvents 次のメモへMI As ToolStripMenuItem
    Friend WithEvents 前のメモへMI As ToolStripMenuItem
    Friend WithEvents Border3 As ToolStripSeparator
    Friend WithEvents 前面表示MI As ToolStripMenuItem
    Friend WithEvents チェッククリアMI As ToolStripMenuItem
    Friend WithEvents 整列停止MI As ToolStripMenuItem
    Friend WithEvents 画像削除MI As ToolStripMenuItem
    Friend WithEvents タスクバーMI As ToolStripMenuItem
    Friend WithEvents 設定MI As ToolStripMenuItem
    Friend WithEvents フォントMI As ToolStripMenuItem
    Friend WithEvents この幅MI As ToolStripMenuItem
    Friend WithEvents 上限MI As ToolStripMenuItem
    Friend WithEvents 下限MI As ToolStripMenuItem
    Friend WithEvents Border5 As ToolStripSeparator
    Friend WithEvents 下整列MI As ToolStripMenuItem
    Friend WithEvents 右整列MI As ToolStripMenuItem
    Friend WithEvents 強制整列MI As ToolStripMenuItem
    Friend WithEvents トレイMI As ToolStripMenuItem
    Friend WithEvents Border6 As ToolStripSeparator
End Class
End Namespace
