Namespace garnetro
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label = New System.Windows.Forms.Label()
        Me.Menu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.新規MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.編集MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.削除MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.複製MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.チェッククリアMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.画像削除MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.作成日表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar1 = New System.Windows.Forms.ToolStripSeparator()
        Me.コピーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.書式付コピーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピー1MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピー2MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピー3MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピー行MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピー以降MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar2 = New System.Windows.Forms.ToolStripSeparator()
        Me.整列MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.この幅MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.上限MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.下限MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar6 = New System.Windows.Forms.ToolStripSeparator()
        Me.下整列MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.右整列MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.強制整列MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar4 = New System.Windows.Forms.ToolStripSeparator()
        Me.整列停止MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.前面表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.タスクバーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar3 = New System.Windows.Forms.ToolStripSeparator()
        Me.次のメモへMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.前のメモへMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PicB1 = New System.Windows.Forms.PictureBox()
        Me.PicB2 = New System.Windows.Forms.PictureBox()
        Me.PicB3 = New System.Windows.Forms.PictureBox()
        Me.Menu1.SuspendLayout()
        CType(Me.PicB1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicB2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicB3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label
        '
        Me.Label.AllowDrop = True
        Me.Label.AutoEllipsis = True
        Me.Label.AutoSize = True
        Me.Label.ContextMenuStrip = Me.Menu1
        Me.Label.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label.Location = New System.Drawing.Point(2, 2)
        Me.Label.Margin = New System.Windows.Forms.Padding(0)
        Me.Label.MinimumSize = New System.Drawing.Size(40, 0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(40, 12)
        Me.Label.TabIndex = 0
        Me.Label.UseMnemonic = False
        '
        'Menu1
        '
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新規MI, Me.編集MI, Me.削除MI, Me.複製MI, Me.チェッククリアMI, Me.画像削除MI, Me.作成日表示MI, Me.Bar1, Me.コピーMI, Me.コピー行MI, Me.コピー以降MI, Me.Bar2, Me.整列MI, Me.Bar4, Me.整列停止MI, Me.前面表示MI, Me.タスクバーMI, Me.Bar3, Me.次のメモへMI, Me.前のメモへMI})
        Me.Menu1.Name = "ContextMenuStrip1"
        Me.Menu1.Size = New System.Drawing.Size(154, 380)
        '
        '新規MI
        '
        Me.新規MI.Name = "新規MI"
        Me.新規MI.Size = New System.Drawing.Size(153, 22)
        Me.新規MI.Text = "新規作成"
        '
        '編集MI
        '
        Me.編集MI.Name = "編集MI"
        Me.編集MI.Size = New System.Drawing.Size(153, 22)
        Me.編集MI.Text = "編集"
        '
        '削除MI
        '
        Me.削除MI.Name = "削除MI"
        Me.削除MI.Size = New System.Drawing.Size(153, 22)
        Me.削除MI.Text = "削除"
        '
        '複製MI
        '
        Me.複製MI.Name = "複製MI"
        Me.複製MI.Size = New System.Drawing.Size(153, 22)
        Me.複製MI.Text = "複製"
        '
        'チェッククリアMI
        '
        Me.チェッククリアMI.Name = "チェッククリアMI"
        Me.チェッククリアMI.Size = New System.Drawing.Size(153, 22)
        Me.チェッククリアMI.Text = "☑のクリア"
        '
        '画像削除MI
        '
        Me.画像削除MI.Name = "画像削除MI"
        Me.画像削除MI.Size = New System.Drawing.Size(153, 22)
        Me.画像削除MI.Text = "画像の削除"
        '
        '作成日表示MI
        '
        Me.作成日表示MI.Name = "作成日表示MI"
        Me.作成日表示MI.Size = New System.Drawing.Size(153, 22)
        Me.作成日表示MI.Text = "作成日の表示"
        '
        'Bar1
        '
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(150, 6)
        '
        'コピーMI
        '
        Me.コピーMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.書式付コピーMI, Me.コピー1MI, Me.コピー2MI, Me.コピー3MI})
        Me.コピーMI.Name = "コピーMI"
        Me.コピーMI.Size = New System.Drawing.Size(153, 22)
        Me.コピーMI.Text = "コピー"
        '
        '書式付コピーMI
        '
        Me.書式付コピーMI.Name = "書式付コピーMI"
        Me.書式付コピーMI.Size = New System.Drawing.Size(146, 22)
        Me.書式付コピーMI.Text = "コピー (書式付)"
        '
        'コピー1MI
        '
        Me.コピー1MI.Name = "コピー1MI"
        Me.コピー1MI.Size = New System.Drawing.Size(146, 22)
        Me.コピー1MI.Text = "コピー (1)"
        '
        'コピー2MI
        '
        Me.コピー2MI.Name = "コピー2MI"
        Me.コピー2MI.Size = New System.Drawing.Size(146, 22)
        Me.コピー2MI.Text = "コピー (2)"
        '
        'コピー3MI
        '
        Me.コピー3MI.Name = "コピー3MI"
        Me.コピー3MI.Size = New System.Drawing.Size(146, 22)
        Me.コピー3MI.Text = "コピー (3)"
        '
        'コピー行MI
        '
        Me.コピー行MI.Name = "コピー行MI"
        Me.コピー行MI.Size = New System.Drawing.Size(153, 22)
        Me.コピー行MI.Text = "コピー (1行)"
        '
        'コピー以降MI
        '
        Me.コピー以降MI.Name = "コピー以降MI"
        Me.コピー以降MI.Size = New System.Drawing.Size(153, 22)
        Me.コピー以降MI.Text = "コピー (これ以降)"
        '
        'Bar2
        '
        Me.Bar2.Name = "Bar2"
        Me.Bar2.Size = New System.Drawing.Size(150, 6)
        '
        '整列MI
        '
        Me.整列MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.この幅MI, Me.上限MI, Me.下限MI, Me.Bar6, Me.下整列MI, Me.右整列MI, Me.強制整列MI})
        Me.整列MI.Name = "整列MI"
        Me.整列MI.Size = New System.Drawing.Size(153, 22)
        Me.整列MI.Text = "整列制御"
        '
        'この幅MI
        '
        Me.この幅MI.Name = "この幅MI"
        Me.この幅MI.Size = New System.Drawing.Size(137, 22)
        Me.この幅MI.Text = "この幅で"
        '
        '上限MI
        '
        Me.上限MI.Name = "上限MI"
        Me.上限MI.Size = New System.Drawing.Size(137, 22)
        Me.上限MI.Text = "この高さから"
        '
        '下限MI
        '
        Me.下限MI.Name = "下限MI"
        Me.下限MI.Size = New System.Drawing.Size(137, 22)
        Me.下限MI.Text = "この下まで"
        '
        'Bar6
        '
        Me.Bar6.Name = "Bar6"
        Me.Bar6.Size = New System.Drawing.Size(134, 6)
        '
        '下整列MI
        '
        Me.下整列MI.Name = "下整列MI"
        Me.下整列MI.Size = New System.Drawing.Size(137, 22)
        Me.下整列MI.Text = "この下を整列"
        '
        '右整列MI
        '
        Me.右整列MI.Name = "右整列MI"
        Me.右整列MI.Size = New System.Drawing.Size(137, 22)
        Me.右整列MI.Text = "この右を整列"
        '
        '強制整列MI
        '
        Me.強制整列MI.Name = "強制整列MI"
        Me.強制整列MI.Size = New System.Drawing.Size(137, 22)
        Me.強制整列MI.Text = "強制整列"
        '
        'Bar4
        '
        Me.Bar4.Name = "Bar4"
        Me.Bar4.Size = New System.Drawing.Size(150, 6)
        '
        '整列停止MI
        '
        Me.整列停止MI.CheckOnClick = True
        Me.整列停止MI.Name = "整列停止MI"
        Me.整列停止MI.Size = New System.Drawing.Size(153, 22)
        Me.整列停止MI.Text = "整列の停止"
        '
        '前面表示MI
        '
        Me.前面表示MI.Name = "前面表示MI"
        Me.前面表示MI.Size = New System.Drawing.Size(153, 22)
        Me.前面表示MI.Text = "常に手前に表示"
        '
        'タスクバーMI
        '
        Me.タスクバーMI.Name = "タスクバーMI"
        Me.タスクバーMI.Size = New System.Drawing.Size(153, 22)
        Me.タスクバーMI.Text = "タスクバーに表示"
        '
        'Bar3
        '
        Me.Bar3.Name = "Bar3"
        Me.Bar3.Size = New System.Drawing.Size(150, 6)
        '
        '次のメモへMI
        '
        Me.次のメモへMI.Name = "次のメモへMI"
        Me.次のメモへMI.Size = New System.Drawing.Size(153, 22)
        Me.次のメモへMI.Text = "次のメモへ移動"
        '
        '前のメモへMI
        '
        Me.前のメモへMI.Name = "前のメモへMI"
        Me.前のメモへMI.Size = New System.Drawing.Size(153, 22)
        Me.前のメモへMI.Text = "前のメモへ移動"
        '
        'PicB1
        '
        Me.PicB1.Location = New System.Drawing.Point(0, 0)
        Me.PicB1.Margin = New System.Windows.Forms.Padding(0)
        Me.PicB1.Name = "PicB1"
        Me.PicB1.Size = New System.Drawing.Size(44, 4)
        Me.PicB1.TabIndex = 1
        Me.PicB1.TabStop = False
        '
        'PicB2
        '
        Me.PicB2.Location = New System.Drawing.Point(0, 0)
        Me.PicB2.Margin = New System.Windows.Forms.Padding(0)
        Me.PicB2.Name = "PicB2"
        Me.PicB2.Size = New System.Drawing.Size(4, 20)
        Me.PicB2.TabIndex = 2
        Me.PicB2.TabStop = False
        '
        'PicB3
        '
        Me.PicB3.Location = New System.Drawing.Point(40, 0)
        Me.PicB3.Margin = New System.Windows.Forms.Padding(0)
        Me.PicB3.Name = "PicB3"
        Me.PicB3.Size = New System.Drawing.Size(4, 20)
        Me.PicB3.TabIndex = 3
        Me.PicB3.TabStop = False
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.MistyRose
        Me.ClientSize = New System.Drawing.Size(44, 21)
        Me.ControlBox = False
        Me.Controls.Add(Me.PicB2)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.PicB1)
        Me.Controls.Add(Me.PicB3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "Form2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "付箋"
        Me.Menu1.ResumeLayout(False)
        CType(Me.PicB1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicB2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicB3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents PicB1 As System.Windows.Forms.PictureBox
    Friend WithEvents Menu1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 新規MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 削除MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PicB2 As System.Windows.Forms.PictureBox
    Friend WithEvents PicB3 As System.Windows.Forms.PictureBox
    Friend WithEvents Bar1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 作成日表示MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents コピーMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents コピー行MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bar2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 編集MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 複製MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 次のメモへMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 前のメモへMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bar3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 前面表示MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents チェッククリアMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 整列停止MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 画像削除MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents タスクバーMI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 整列MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents この幅MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 上限MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 下限MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 下整列MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右整列MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 強制整列MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bar6 As Windows.Forms.ToolStripSeparator
    Friend WithEvents Bar4 As Windows.Forms.ToolStripSeparator
    Friend WithEvents コピー以降MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents コピー1MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents コピー2MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents コピー3MI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 書式付コピーMI As Windows.Forms.ToolStripMenuItem
End Class
End Namespace
