Namespace Jalviria
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormT
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumR1 = New System.Windows.Forms.NumericUpDown()
        Me.NumT1 = New System.Windows.Forms.NumericUpDown()
        Me.NumT2 = New System.Windows.Forms.NumericUpDown()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ButtonR = New System.Windows.Forms.Button()
        Me.ButtonT = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckedListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Menu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.一時停止MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.設定MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.前面表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.タスクバーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        CType(Me.NumR1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumT1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumT2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Menu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Consolas", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 22)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = " 00:00'00 "
        '
        'NumR1
        '
        Me.NumR1.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NumR1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NumR1.Location = New System.Drawing.Point(3, 29)
        Me.NumR1.Maximum = New Decimal(New Integer() {31553280, 0, 0, 0})
        Me.NumR1.Name = "NumR1"
        Me.NumR1.Size = New System.Drawing.Size(60, 27)
        Me.NumR1.TabIndex = 1
        Me.NumR1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumR1.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'NumT1
        '
        Me.NumT1.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NumT1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NumT1.Location = New System.Drawing.Point(130, 29)
        Me.NumT1.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.NumT1.Name = "NumT1"
        Me.NumT1.Size = New System.Drawing.Size(41, 27)
        Me.NumT1.TabIndex = 3
        Me.NumT1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumT2
        '
        Me.NumT2.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NumT2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NumT2.Location = New System.Drawing.Point(184, 29)
        Me.NumT2.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumT2.Name = "NumT2"
        Me.NumT2.Size = New System.Drawing.Size(41, 27)
        Me.NumT2.TabIndex = 4
        Me.NumT2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBox1.Location = New System.Drawing.Point(3, 87)
        Me.TextBox1.MaxLength = 255
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(276, 60)
        Me.TextBox1.TabIndex = 5
        '
        'ButtonR
        '
        Me.ButtonR.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonR.Location = New System.Drawing.Point(69, 29)
        Me.ButtonR.Name = "ButtonR"
        Me.ButtonR.Size = New System.Drawing.Size(48, 27)
        Me.ButtonR.TabIndex = 6
        Me.ButtonR.Text = "SET"
        Me.ButtonR.UseVisualStyleBackColor = True
        '
        'ButtonT
        '
        Me.ButtonT.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonT.Location = New System.Drawing.Point(231, 29)
        Me.ButtonT.Name = "ButtonT"
        Me.ButtonT.Size = New System.Drawing.Size(48, 27)
        Me.ButtonT.TabIndex = 7
        Me.ButtonT.Text = "SET"
        Me.ButtonT.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.CheckOnClick = True
        Me.CheckBox1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox1.FormattingEnabled = True
        Me.CheckBox1.Items.AddRange(New Object() {"自動リスタート"})
        Me.CheckBox1.Location = New System.Drawing.Point(177, 2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(102, 23)
        Me.CheckBox1.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 17)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "終了メッセージと終了時の処理"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Consolas", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(168, 28)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 24)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = ":"
        '
        'Menu1
        '
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.一時停止MI, Me.設定MI, Me.前面表示MI, Me.タスクバーMI})
        Me.Menu1.Name = "ContextMenuStrip1"
        Me.Menu1.Size = New System.Drawing.Size(153, 92)
        '
        '一時停止MI
        '
        Me.一時停止MI.Name = "一時停止MI"
        Me.一時停止MI.Size = New System.Drawing.Size(152, 22)
        Me.一時停止MI.Text = "一時停止"
        '
        '設定MI
        '
        Me.設定MI.Name = "設定MI"
        Me.設定MI.Size = New System.Drawing.Size(152, 22)
        Me.設定MI.Text = "設定画面"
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
        'ComboBox1
        '
        Me.ComboBox1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"何もしない", "スリープ", "休止", "起動"})
        Me.ComboBox1.Location = New System.Drawing.Point(184, 60)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(95, 23)
        Me.ComboBox1.TabIndex = 11
        '
        'FormT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(282, 151)
        Me.ContextMenuStrip = Me.Menu1
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.ButtonT)
        Me.Controls.Add(Me.ButtonR)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.NumT2)
        Me.Controls.Add(Me.NumT1)
        Me.Controls.Add(Me.NumR1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FormT"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "シャミタイマー"
        CType(Me.NumR1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumT1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumT2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Menu1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents NumR1 As NumericUpDown
    Friend WithEvents NumT1 As NumericUpDown
    Friend WithEvents NumT2 As NumericUpDown
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents ButtonR As Button
    Friend WithEvents ButtonT As Button
    Friend WithEvents CheckBox1 As CheckedListBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label3 As Label
    Friend WithEvents Menu1 As ContextMenuStrip
    Friend WithEvents 一時停止MI As ToolStripMenuItem
    Friend WithEvents 前面表示MI As ToolStripMenuItem
    Friend WithEvents 設定MI As ToolStripMenuItem
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents タスクバーMI As ToolStripMenuItem
End Class
End Namespace
