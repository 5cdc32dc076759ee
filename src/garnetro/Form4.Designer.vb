#If JALVIRIA Then
Namespace Jalviria
#Else
Namespace garnetro
#End If
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form4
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
        Me.Label = New System.Windows.Forms.Label()
        Me.Bt_OK = New System.Windows.Forms.Button()
        Me.Bt_Cancel = New System.Windows.Forms.Button()
        Me.TextBox = New System.Windows.Forms.TextBox()
        Me.CheckBox = New System.Windows.Forms.CheckBox()
        Me.Bt_Change = New System.Windows.Forms.Button()
        Me.CB鍵 = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.Location = New System.Drawing.Point(12, 10)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(206, 36)
        Me.Label.TabIndex = 0
        Me.Label.Text = "暗号鍵を入力してください" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "よく確認してからOKボタンを押してください！"
        '
        'Bt_OK
        '
        Me.Bt_OK.Location = New System.Drawing.Point(290, 12)
        Me.Bt_OK.Name = "Bt_OK"
        Me.Bt_OK.Size = New System.Drawing.Size(60, 20)
        Me.Bt_OK.TabIndex = 2
        Me.Bt_OK.Text = "OK"
        Me.Bt_OK.UseVisualStyleBackColor = True
        '
        'Bt_Cancel
        '
        Me.Bt_Cancel.Location = New System.Drawing.Point(290, 38)
        Me.Bt_Cancel.Name = "Bt_Cancel"
        Me.Bt_Cancel.Size = New System.Drawing.Size(60, 20)
        Me.Bt_Cancel.TabIndex = 3
        Me.Bt_Cancel.Text = "キャンセル"
        Me.Bt_Cancel.UseVisualStyleBackColor = True
        '
        'TextBox
        '
        Me.TextBox.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox.Location = New System.Drawing.Point(14, 98)
        Me.TextBox.Name = "TextBox"
        Me.TextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9926)
        Me.TextBox.Size = New System.Drawing.Size(336, 19)
        Me.TextBox.TabIndex = 1
        '
        'CheckBox
        '
        Me.CheckBox.AutoSize = True
        Me.CheckBox.Location = New System.Drawing.Point(15, 77)
        Me.CheckBox.Name = "CheckBox"
        Me.CheckBox.Size = New System.Drawing.Size(164, 16)
        Me.CheckBox.TabIndex = 4
        Me.CheckBox.Text = "Show Password (漢字入力)"
        Me.CheckBox.UseVisualStyleBackColor = True
        '
        'Bt_Change
        '
        Me.Bt_Change.Location = New System.Drawing.Point(290, 64)
        Me.Bt_Change.Name = "Bt_Change"
        Me.Bt_Change.Size = New System.Drawing.Size(60, 20)
        Me.Bt_Change.TabIndex = 5
        Me.Bt_Change.Text = "変更"
        Me.Bt_Change.UseVisualStyleBackColor = True
        '
        'CB鍵
        '
        Me.CB鍵.AutoSize = True
        Me.CB鍵.Location = New System.Drawing.Point(15, 55)
        Me.CB鍵.Name = "CB鍵"
        Me.CB鍵.Size = New System.Drawing.Size(69, 16)
        Me.CB鍵.TabIndex = 6
        Me.CB鍵.Text = "鍵を保持"
        Me.CB鍵.UseVisualStyleBackColor = True
        '
        'Form4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(364, 131)
        Me.Controls.Add(Me.CB鍵)
        Me.Controls.Add(Me.Bt_Change)
        Me.Controls.Add(Me.CheckBox)
        Me.Controls.Add(Me.TextBox)
        Me.Controls.Add(Me.Bt_Cancel)
        Me.Controls.Add(Me.Bt_OK)
        Me.Controls.Add(Me.Label)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form4"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Password"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents Bt_OK As System.Windows.Forms.Button
    Friend WithEvents Bt_Cancel As System.Windows.Forms.Button
    Friend WithEvents TextBox As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Bt_Change As System.Windows.Forms.Button
    Friend WithEvents CB鍵 As CheckBox
End Class
End Namespace
