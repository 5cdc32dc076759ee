' MakeBoxButton is shared by both versions of the program: each project compiles this file
' into its own DTM (Jalviria defines JALVIRIA).
#If JALVIRIA Then
Namespace Jalviria
#Else
Namespace garnetro
#End If
Partial Public Class DTM
    Inherits Form

    Private Sub MakeBoxButton()
        ' Ratio of current DPI to 96, e.g. 144 DPI gives 1.5, so the heights below scale (612
        ' becomes 918).
        xScale = CSng(CurrentAutoScaleDimensions.Width / 96)
        Dim BW = BOX00.Width
        Dim BH = BOX00.Height
        Dim inWidth As Integer = Screen.FromControl(Me).Bounds.Width    'ディスプレーサイズ
        ' One button per button-width across the screen, rounded up, e.g. 1920 / 75 = 25.6 gives
        ' 26.
        BOX_MAX = CInt(Math.Ceiling(inWidth / BW))    'BOXの数

        ' The arrays only grow, never shrink.
        If BOX_MAX > xBox.Count Then
            ReDim xBox(BOX_MAX - 1)
            ReDim Me.BOX(BOX_MAX - 1)
            ReDim Me.MIBOX(BOX_MAX - 1)
        End If
        BOXAMAX = BOX_MAX
        ' The template button is only used for its size, which is already copied into BW and BH.
        BOX00.Dispose()

        '移動メニューボタンの生成
        移動MI.DropDown = New ContextMenuStrip(components) With {.Name = "Menu2_移動"}

        For i = 0 To BOX_MAX - 1
            Me.BOX(i) = New Button With {
                .BackColor = Color.FromArgb(184, 255, 192),
                .Font = New Font("Meiryo UI", 8.0!),
                .Location = New Point(i * BW, 0),
                .Margin = New Padding(0),
                .Name = "BOX" & i + 1,
                .Size = New Size(BW, BH),
                .TabIndex = 101 + i,
                .Text = "BOX " & (i + 1).ToString("00"),
                .UseMnemonic = False,
                .UseVisualStyleBackColor = False
            }
            Controls.Add(Me.BOX(i))
            AddHandler Me.BOX(i).MouseDown, AddressOf BOX00_Click   'イベントハンドラーの関連付け
            AddHandler Me.BOX(i).KeyDown, AddressOf BOX00_KeyDown

            MIBOX(i) = New ToolStripMenuItem With {
                .Name = "MIBOX" & i + 1,
                .Text = "BOX " & (i + 1).ToString("00")
            }
            移動MI.DropDownItems.Add(MIBOX(i))
            AddHandler MIBOX(i).Click, AddressOf MI移動_Click
        Next

        ResumeLayout()
    End Sub
End Class
End Namespace
