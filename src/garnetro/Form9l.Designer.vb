Namespace garnetro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form9l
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
        Me.Radio1 = New System.Windows.Forms.RadioButton()
        Me.Radio2 = New System.Windows.Forms.RadioButton()
        Me.Radio3 = New System.Windows.Forms.RadioButton()
        Me.CB1 = New System.Windows.Forms.CheckBox()
        Me.Num1 = New System.Windows.Forms.NumericUpDown()
        Me.Bt_OK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.Num1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Radio1
        '
        Me.Radio1.AutoSize = True
        Me.Radio1.Checked = True
        Me.Radio1.Location = New System.Drawing.Point(13, 14)
        Me.Radio1.Name = "Radio1"
        Me.Radio1.Size = New System.Drawing.Size(66, 16)
        Me.Radio1.TabIndex = 0
        Me.Radio1.TabStop = True
        Me.Radio1.Text = "番号なし"
        Me.Radio1.UseVisualStyleBackColor = True
        '
        'Radio2
        '
        Me.Radio2.AutoSize = True
        Me.Radio2.Location = New System.Drawing.Point(82, 14)
        Me.Radio2.Name = "Radio2"
        Me.Radio2.Size = New System.Drawing.Size(68, 16)
        Me.Radio2.TabIndex = 1
        Me.Radio2.Text = "番号付き"
        Me.Radio2.UseVisualStyleBackColor = True
        '
        'Radio3
        '
        Me.Radio3.AutoSize = True
        Me.Radio3.Location = New System.Drawing.Point(153, 14)
        Me.Radio3.Name = "Radio3"
        Me.Radio3.Size = New System.Drawing.Size(47, 16)
        Me.Radio3.TabIndex = 2
        Me.Radio3.Text = "説明"
        Me.Radio3.UseVisualStyleBackColor = True
        '
        'CB1
        '
        Me.CB1.AutoSize = True
        Me.CB1.Checked = True
        Me.CB1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB1.Location = New System.Drawing.Point(201, 14)
        Me.CB1.Name = "CB1"
        Me.CB1.Size = New System.Drawing.Size(51, 16)
        Me.CB1.TabIndex = 3
        Me.CB1.Text = "<DT>"
        Me.CB1.UseVisualStyleBackColor = True
        '
        'Num1
        '
        Me.Num1.Font = New System.Drawing.Font("Consolas", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Num1.Location = New System.Drawing.Point(49, 46)
        Me.Num1.Name = "Num1"
        Me.Num1.Size = New System.Drawing.Size(68, 25)
        Me.Num1.TabIndex = 4
        Me.Num1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bt_OK
        '
        Me.Bt_OK.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_OK.Location = New System.Drawing.Point(153, 45)
        Me.Bt_OK.Name = "Bt_OK"
        Me.Bt_OK.Size = New System.Drawing.Size(54, 26)
        Me.Bt_OK.TabIndex = 5
        Me.Bt_OK.Text = "挿入"
        Me.Bt_OK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(122, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 23)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "個"
        '
        'Form9l
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(254, 86)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Bt_OK)
        Me.Controls.Add(Me.Num1)
        Me.Controls.Add(Me.CB1)
        Me.Controls.Add(Me.Radio3)
        Me.Controls.Add(Me.Radio2)
        Me.Controls.Add(Me.Radio1)
        Me.Name = "Form9l"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "リストの挿入"
        CType(Me.Num1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Radio1 As RadioButton
    Friend WithEvents Radio2 As RadioButton
    Friend WithEvents Radio3 As RadioButton
    Friend WithEvents CB1 As CheckBox
    Friend WithEvents Num1 As NumericUpDown
    Friend WithEvents Bt_OK As Button
    Friend WithEvents Label1 As Label
End Class
End Namespace
