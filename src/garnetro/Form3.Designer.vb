Namespace garnetro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
        Me.TextBox = New System.Windows.Forms.TextBox()
        Me.Bt_OK = New System.Windows.Forms.Button()
        Me.Bt_CAN = New System.Windows.Forms.Button()
        Me.ColorSet = New System.Windows.Forms.Button()
        Me.CheckList = New System.Windows.Forms.CheckedListBox()
        Me.ColorSel = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'TextBox
        '
        Me.TextBox.AllowDrop = True
        Me.TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TextBox.Location = New System.Drawing.Point(0, 0)
        Me.TextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.TextBox.Multiline = True
        Me.TextBox.Name = "TextBox"
        Me.TextBox.Size = New System.Drawing.Size(300, 220)
        Me.TextBox.TabIndex = 0
        '
        'Bt_OK
        '
        Me.Bt_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Bt_OK.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_OK.Location = New System.Drawing.Point(306, 7)
        Me.Bt_OK.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_OK.Name = "Bt_OK"
        Me.Bt_OK.Size = New System.Drawing.Size(80, 25)
        Me.Bt_OK.TabIndex = 1
        Me.Bt_OK.Text = "OK"
        Me.Bt_OK.UseVisualStyleBackColor = True
        '
        'Bt_CAN
        '
        Me.Bt_CAN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_CAN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Bt_CAN.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_CAN.Location = New System.Drawing.Point(306, 41)
        Me.Bt_CAN.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_CAN.Name = "Bt_CAN"
        Me.Bt_CAN.Size = New System.Drawing.Size(80, 25)
        Me.Bt_CAN.TabIndex = 2
        Me.Bt_CAN.Text = "CANCEL"
        Me.Bt_CAN.UseVisualStyleBackColor = True
        '
        'ColorSet
        '
        Me.ColorSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColorSet.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ColorSet.Location = New System.Drawing.Point(306, 107)
        Me.ColorSet.Name = "ColorSet"
        Me.ColorSet.Size = New System.Drawing.Size(80, 25)
        Me.ColorSet.TabIndex = 3
        Me.ColorSet.Text = "色詳細設定"
        Me.ColorSet.UseVisualStyleBackColor = True
        '
        'CheckList
        '
        Me.CheckList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckList.CheckOnClick = True
        Me.CheckList.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckList.FormattingEnabled = True
        Me.CheckList.Items.AddRange(New Object() {"自動整列", "１行表示", "前面起動", "空行削除"})
        Me.CheckList.Location = New System.Drawing.Point(306, 139)
        Me.CheckList.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckList.Name = "CheckList"
        Me.CheckList.Size = New System.Drawing.Size(80, 76)
        Me.CheckList.TabIndex = 4
        '
        'ColorSel
        '
        Me.ColorSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColorSel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ColorSel.FormattingEnabled = True
        Me.ColorSel.Items.AddRange(New Object() {"　黄色　", "　青色　", "　緑色　", "　桜色　", "　紫色　", "　橙色　", "　水色　", "　碧色　", "　赤色　", "　白色　", "　紺色　", "　朱色　", "　鶯色　", "　瑠璃　", "　萌葱　", "　真紅　", "　紫苑　", "　鳶色　", "　黒色　"})
        Me.ColorSel.Location = New System.Drawing.Point(306, 76)
        Me.ColorSel.Name = "ColorSel"
        Me.ColorSel.Size = New System.Drawing.Size(80, 23)
        Me.ColorSel.TabIndex = 3
        Me.ColorSel.Text = "　色選択"
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(392, 220)
        Me.Controls.Add(Me.ColorSel)
        Me.Controls.Add(Me.CheckList)
        Me.Controls.Add(Me.ColorSet)
        Me.Controls.Add(Me.Bt_CAN)
        Me.Controls.Add(Me.Bt_OK)
        Me.Controls.Add(Me.TextBox)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "Form3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Bt_OK As System.Windows.Forms.Button
    Friend WithEvents Bt_CAN As System.Windows.Forms.Button
    Friend WithEvents ColorSet As System.Windows.Forms.Button
    Friend WithEvents CheckList As System.Windows.Forms.CheckedListBox
    Friend WithEvents ColorSel As System.Windows.Forms.ComboBox
End Class
End Namespace
