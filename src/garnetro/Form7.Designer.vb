#If JALVIRIA Then
Namespace Jalviria
#Else
Namespace garnetro
#End If
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form7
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Date1 = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Date2 = New System.Windows.Forms.DateTimePicker()
        Me.Bt_OK = New System.Windows.Forms.Button()
        Me.Bt_Now = New System.Windows.Forms.Button()
        Me.Bt_Copy = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "作成日時"
        '
        'Date1
        '
        Me.Date1.CustomFormat = "yyyy/MM/dd(ddd) HH:mm:ss"
        Me.Date1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Date1.Location = New System.Drawing.Point(20, 30)
        Me.Date1.Name = "Date1"
        Me.Date1.Size = New System.Drawing.Size(170, 19)
        Me.Date1.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "更新日時"
        '
        'Date2
        '
        Me.Date2.CustomFormat = "yyyy/MM/dd(ddd) HH:mm:ss"
        Me.Date2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Date2.Location = New System.Drawing.Point(20, 81)
        Me.Date2.Name = "Date2"
        Me.Date2.Size = New System.Drawing.Size(170, 19)
        Me.Date2.TabIndex = 4
        '
        'Bt_OK
        '
        Me.Bt_OK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_OK.Location = New System.Drawing.Point(210, 15)
        Me.Bt_OK.Name = "Bt_OK"
        Me.Bt_OK.Size = New System.Drawing.Size(60, 40)
        Me.Bt_OK.TabIndex = 0
        Me.Bt_OK.Text = "変更"
        Me.Bt_OK.UseVisualStyleBackColor = True
        '
        'Bt_Now
        '
        Me.Bt_Now.Location = New System.Drawing.Point(210, 85)
        Me.Bt_Now.Name = "Bt_Now"
        Me.Bt_Now.Size = New System.Drawing.Size(60, 20)
        Me.Bt_Now.TabIndex = 5
        Me.Bt_Now.Text = "NOW"
        Me.Bt_Now.UseVisualStyleBackColor = True
        '
        'Bt_Copy
        '
        Me.Bt_Copy.Location = New System.Drawing.Point(210, 60)
        Me.Bt_Copy.Name = "Bt_Copy"
        Me.Bt_Copy.Size = New System.Drawing.Size(60, 20)
        Me.Bt_Copy.TabIndex = 6
        Me.Bt_Copy.Text = "COPY"
        Me.Bt_Copy.UseVisualStyleBackColor = True
        '
        'Form7
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(294, 121)
        Me.Controls.Add(Me.Bt_Copy)
        Me.Controls.Add(Me.Bt_Now)
        Me.Controls.Add(Me.Bt_OK)
        Me.Controls.Add(Me.Date2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Date1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form7"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Date1 As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents Date2 As DateTimePicker
    Friend WithEvents Bt_OK As Button
    Friend WithEvents Bt_Now As Button
    Friend WithEvents Bt_Copy As Button
End Class
End Namespace
