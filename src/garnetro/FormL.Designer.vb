#If JALVIRIA Then
Namespace Jalviria
#Else
Namespace garnetro
#End If
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormL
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PicBox = New System.Windows.Forms.PictureBox()
        Me.Label = New System.Windows.Forms.Label()
        Me.Menu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.色変更MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.赤MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.緑MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.青MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.削除MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Menu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicBox
        '
        Me.PicBox.Location = New System.Drawing.Point(0, 0)
        Me.PicBox.Margin = New System.Windows.Forms.Padding(0)
        Me.PicBox.Name = "PicBox"
        Me.PicBox.Size = New System.Drawing.Size(200, 1)
        Me.PicBox.TabIndex = 0
        Me.PicBox.TabStop = False
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.BackColor = System.Drawing.Color.DeepPink
        Me.Label.ContextMenuStrip = Me.Menu1
        Me.Label.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label.ForeColor = System.Drawing.Color.White
        Me.Label.Location = New System.Drawing.Point(0, 0)
        Me.Label.Margin = New System.Windows.Forms.Padding(0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(34, 13)
        Me.Label.TabIndex = 1
        Me.Label.Text = "-0000"
        '
        'Menu1
        '
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.色変更MI, Me.削除MI})
        Me.Menu1.Name = "ContextMenuStrip1"
        Me.Menu1.Size = New System.Drawing.Size(111, 48)
        '
        '色変更MI
        '
        Me.色変更MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.赤MI, Me.緑MI, Me.青MI})
        Me.色変更MI.Name = "色変更MI"
        Me.色変更MI.Size = New System.Drawing.Size(110, 22)
        Me.色変更MI.Text = "色変更"
        '
        '赤MI
        '
        Me.赤MI.Checked = True
        Me.赤MI.CheckState = System.Windows.Forms.CheckState.Checked
        Me.赤MI.Name = "赤MI"
        Me.赤MI.Size = New System.Drawing.Size(86, 22)
        Me.赤MI.Text = "赤"
        '
        '緑MI
        '
        Me.緑MI.Name = "緑MI"
        Me.緑MI.Size = New System.Drawing.Size(86, 22)
        Me.緑MI.Text = "緑"
        '
        '青MI
        '
        Me.青MI.Name = "青MI"
        Me.青MI.Size = New System.Drawing.Size(86, 22)
        Me.青MI.Text = "青"
        '
        '削除MI
        '
        Me.削除MI.Name = "削除MI"
        Me.削除MI.Size = New System.Drawing.Size(110, 22)
        Me.削除MI.Text = "削除"
        '
        'FormL
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(2, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(200, 30)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.PicBox)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "FormL"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(2, Byte), Integer), CType(CType(1, Byte), Integer))
        CType(Me.PicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Menu1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PicBox As PictureBox
    Friend WithEvents Label As Label
    Friend WithEvents Menu1 As ContextMenuStrip
    Friend WithEvents 色変更MI As ToolStripMenuItem
    Friend WithEvents 削除MI As ToolStripMenuItem
    Friend WithEvents 赤MI As ToolStripMenuItem
    Friend WithEvents 緑MI As ToolStripMenuItem
    Friend WithEvents 青MI As ToolStripMenuItem
    Friend WithEvents ToolTip As ToolTip
End Class
End Namespace
