Namespace garnetro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form9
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
        Me.Num1 = New System.Windows.Forms.NumericUpDown()
        Me.Num2 = New System.Windows.Forms.NumericUpDown()
        Me.Lab1 = New System.Windows.Forms.Label()
        Me.CB1 = New System.Windows.Forms.CheckBox()
        Me.Bt_OK = New System.Windows.Forms.Button()
        CType(Me.Num1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Num2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Num1
        '
        Me.Num1.Font = New System.Drawing.Font("Consolas", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Num1.Location = New System.Drawing.Point(18, 35)
        Me.Num1.Name = "Num1"
        Me.Num1.Size = New System.Drawing.Size(57, 25)
        Me.Num1.TabIndex = 0
        Me.Num1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Num2
        '
        Me.Num2.Font = New System.Drawing.Font("Consolas", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Num2.Location = New System.Drawing.Point(94, 35)
        Me.Num2.Name = "Num2"
        Me.Num2.Size = New System.Drawing.Size(48, 25)
        Me.Num2.TabIndex = 1
        Me.Num2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lab1
        '
        Me.Lab1.AutoSize = True
        Me.Lab1.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lab1.Location = New System.Drawing.Point(15, 11)
        Me.Lab1.Name = "Lab1"
        Me.Lab1.Size = New System.Drawing.Size(145, 46)
        Me.Lab1.TabIndex = 2
        Me.Lab1.Text = "行（横）　列（縦）" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　　　　× "
        '
        'CB1
        '
        Me.CB1.AutoSize = True
        Me.CB1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CB1.Location = New System.Drawing.Point(153, 10)
        Me.CB1.Name = "CB1"
        Me.CB1.Size = New System.Drawing.Size(54, 24)
        Me.CB1.TabIndex = 3
        Me.CB1.Text = "表頭"
        Me.CB1.UseVisualStyleBackColor = True
        '
        'Bt_OK
        '
        Me.Bt_OK.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_OK.Location = New System.Drawing.Point(152, 34)
        Me.Bt_OK.Name = "Bt_OK"
        Me.Bt_OK.Size = New System.Drawing.Size(54, 26)
        Me.Bt_OK.TabIndex = 4
        Me.Bt_OK.Text = "挿入"
        Me.Bt_OK.UseVisualStyleBackColor = True
        '
        'Form9
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 76)
        Me.Controls.Add(Me.Bt_OK)
        Me.Controls.Add(Me.CB1)
        Me.Controls.Add(Me.Num2)
        Me.Controls.Add(Me.Num1)
        Me.Controls.Add(Me.Lab1)
        Me.Name = "Form9"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "表の挿入"
        CType(Me.Num1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Num2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Num1 As NumericUpDown
    Friend WithEvents Num2 As NumericUpDown
    Friend WithEvents Lab1 As Label
    Friend WithEvents CB1 As CheckBox
    Friend WithEvents Bt_OK As Button
End Class
End Namespace
