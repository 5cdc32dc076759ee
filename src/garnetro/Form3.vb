' Form3 is the edit dialog for one memo. Show(i, w, h) copies the memo's stored attributes into
' the text box and check list, sizes the form to fit the text, and places it near the memo. It
' also decides whether the slot is a new memo. OK writes the edited text, colour and flags back
' into DTM.xMemoAtr(i). Form3_Closed runs after both OK and Cancel: it clears the edit flag,
' redraws the label, and then either saves or deletes the new slot. The fields xI, xNew, xOK,
' xWidth and xTop carry state from Show to the handlers, so Show must run before any button is
' used.
Option Explicit On
Option Strict On

Imports System.Text.RegularExpressions

Namespace garnetro
Friend Class Form3
    ''' <summary>
    ''' Index of the memo being edited, set by Show; every handler uses it to index the DTM arrays.
    ''' </summary>
    Dim xI As Integer
    ''' <summary>
    ''' True when the index equals DTM.xMemo.Max. It controls the window title, the disabled Cancel
    ''' button, LastColor, placement, and deletion of the slot on cancel.
    ''' </summary>
    Dim xNew As Boolean
    ''' <summary>
    ''' Set only by the OK handler just before Close, so Form3_Closed can tell a confirmed edit from
    ''' Cancel or the close box.
    ''' </summary>
    Dim xOK As Boolean
    ''' <summary>
    ''' Width of the memo form when the dialog opened. OK compares it with the width after LabelDraw
    ''' to shift adjusted memos.
    ''' </summary>
    Dim xWidth As Integer
    ''' <summary>
    ''' TopS value at open time. OK changes TopMost only if check list item 2 differs from this.
    ''' </summary>
    Dim xTop As Boolean

    ' Form3.Show()の処理
    Public Overloads Sub Show(ByVal i As Integer, ByVal w As Integer, ByVal h As Integer)
        Dim ff, ft As Integer, sr As System.Drawing.Rectangle
        Dim xDpi As Single

        '　変数初期設定
        xI = i
        xOK = False
        xWidth = DTM.xMemoForm(i).Width                     ' 引数として渡された定型文の初期幅

        '　Windowオープン幣の基本処理
        DTM.xMemoAtr(i).Edit = True                         ' メモ編集中
        TextBox.BackColor = DTM.xMemoAtr(i).Color           ' Tex色
        TextBox.ForeColor = DTM.PenColor(DTM.xMemoAtr(i).Color)
        TextBox.Font = DTM.xMemo.Font
        xTop = DTM.xMemoAtr(i).TopS                         ' 前面設定スイッチ
        ' Check list items: 0 is Adjust, 1 is Hide, 2 is the front setting; OK also reads item 3
        ' (blank-line removal), which is not set here.
        CheckList.SetItemChecked(0, DTM.xMemoAtr(i).Adjust) ' Checkboxに状態反映
        CheckList.SetItemChecked(1, DTM.xMemoAtr(i).Hide)
        CheckList.SetItemChecked(2, xTop)
        ' The height is matched first so the h comparison below measures against the full client
        ' height.
        TextBox.Height = Me.ClientSize.Height               ' フォーム高さ=テキストボックス高さ


        '　長すぎる行の判定→表示改行OFF
        If w > TextBox.Width - 12 Then
            Me.Width += w - TextBox.Width + 16
        End If

        '　高さは自動設定
        If h > TextBox.Height - 12 Then
            Me.Height += h - TextBox.Height + 16
        End If


        'Form3のサイズ・位置調整
        xDpi = Me.CurrentAutoScaleDimensions.Width / 96  'DPI取得

        ' スクロールバー横幅b
        If DTM.xMemoAtr(i).Text.Contains("://") Then
            TextBox.WordWrap = False
            TextBox.ScrollBars = ScrollBars.Horizontal
            Me.Size = New System.Drawing.Size(Me.Size.Width, CInt(Me.Size.Height + 18 * xDpi))
        End If

        ' 新規メモの場合とそうでない場合
        If i = DTM.xMemo.Max Then
            xNew = True
            Me.Text = "新規 Memo " & (i + 1).ToString
            TextBox.Text = ""
            ' Only the button is disabled; closing with the close box still reaches Form3_Closed,
            ' which deletes the new slot.
            Bt_CAN.Enabled = False   '新規の場合、キャンセルボタン無効
            Me.StartPosition = FormStartPosition.CenterScreen
        Else  '編集時の処理
            xNew = False
            Me.Text = "Memo " & (i + 1).ToString & " の編集"  'Label表示
            TextBox.Text = DTM.xMemoAtr(i).Text
            Me.StartPosition = FormStartPosition.Manual  '座標指定可能に

            ' メモ選択位置（メモの左上隅が基準）
            If DTM.xMemoAtr(i).Hide Then
                ff = DTM.xMemoAtr(i).HidePos.X
                ft = DTM.xMemoAtr(i).HidePos.Y
            Else
                ff = DTM.xMemoAtr(i).Locate.X
                ft = DTM.xMemoAtr(i).Locate.Y
            End If

            ' Form3オフセット（Form3上部1/3が基準）
            ff = CInt(ff - Me.Width / 4)  ' Form3は半分以上左に出す
            ft = CInt(ft - Me.Height / 3)

            ' 右端、下端は欠けるので内側補正
            sr = Screen.GetWorkingArea(Me) ' デスクトップエリア

            ' Clamp into the working area, with the left and top edges taking priority. Example:
            ' area 0–1920, ff 1700, Width 400 gives 2100 > 1920, so ff becomes 1520.
            If ff < sr.X Then  ' 左端は欠けない
                ff = sr.X
            ElseIf ff + Me.Width > sr.X + sr.Width Then ' 欠けそうなら内部移動
                ff = sr.X + sr.Width - Me.Width
            End If

            If ft < sr.Y Then  ' 上端は欠けない
                ft = sr.Y
            ElseIf ft + Me.Height > sr.Y + sr.Height Then ' 欠けそうなら内部移動
                ft = sr.Y + sr.Height - Me.Height
            End If

            ' 初期位置の設定
            Me.Location = New System.Drawing.Point(ff, ft)
        End If

        ' Windowオープン
        MyBase.Show()

    End Sub

    Private Sub Btn_OK_Click(ByVal sender As Object,
                             ByVal e As EventArgs) Handles Bt_OK.Click
        Dim k As Integer

        k = xI
        If xNew Then
            DTM.xMemo.LastColor = TextBox.BackColor
        End If
        ' TopMost is only overwritten when the user toggled item 2; the memo form's TopMost is
        ' then applied either way.
        If xTop <> CheckList.GetItemChecked(2) Then
            DTM.xMemoAtr(k).TopMost = CheckList.GetItemChecked(2)
        End If
        DTM.xMemoForm(k).TopMost = DTM.xMemoAtr(k).TopMost

        '  メモの文字処理........................................................
        Dim sFull As String

        '  まずは、改行コードの統一
        sFull = TextBox.Text
        ' CRLF must be replaced before lone CR, otherwise each CRLF would become two LFs. Working
        ' in LF alone lets the regexes below match just "\n".
        sFull = sFull.Replace(vbCrLf, vbLf)   ' 日付書式にも影響するので注意
        sFull = sFull.Replace(vbCr, vbLf)

        ' 空行削除が設定されている場合、文頭の改行、空改行の削除
        If CheckList.GetItemChecked(3) Then
            ' Example: "\n \n本文\n\n\n次" first loses its leading blank lines, giving "本文\n\n\n次".
            ' The second pattern then folds "\n\n\n" into one LF, giving "本文\n次".
            sFull = Regex.Replace(sFull, "^([ 　\t]*\n)+", "")  ' 文頭改行削除
            '  空行(全角スペースやタブが混入した行も含む)も、改行1文字に置換
            sFull = Regex.Replace(sFull, "\n([ 　\t]*\n)+", vbLf)
        End If

        '  メモの内容・種別をメモAtrに保存
        DTM.xMemoAtr(k).Text = sFull.Replace(vbLf, vbCrLf)  ' Textbox改行を元に戻す
        DTM.xMemoAtr(k).Color = TextBox.BackColor
        DTM.xMemoAtr(k).Adjust = CheckList.GetItemChecked(0)  '自動整列保存
        DTM.xMemoAtr(k).Hide = CheckList.GetItemChecked(1)　　'１行表示保存
        DTM.xMemoAtr(k).TopS = CheckList.GetItemChecked(2)　　'前面設定保存

        ' 新規メモの場合の作成時刻を表示内容の日付と同期
        If DTM.xMemoAtr(k).CreateTime = "" Then
            DTM.xMemoAtr(k).CreateTime = DateTime.Now.ToString("yyyy年M月d日(ddd) HH:mm")
        End If

        '  Memoラベルの作製
        DTM.LabelDraw(k)

        '  メモ位置情報の結合
        '   　自動整列なしなので左移動の場合即セーブ
        If DTM.xMemoAtr(k).Adjust Then
            DTM.xMemoAtr(k).Locate = New Point(DTM.xMemoAtr(k).Locate.X - (DTM.xMemoForm(k).Width - xWidth),
                                                DTM.xMemoAtr(k).Locate.Y)
        ElseIf xNew Then
            ' A new memo that is not adjusted is placed at the text box's screen position, offset
            ' by (3, 2).
            Dim p As Point = Me.PointToScreen(TextBox.Location)
            DTM.xMemoAtr(k).Locate = New Point(p.X + 3, p.Y + 2)
        End If

        'Unknownスタックのピン止め解除
        If DTM.xMemoAtr(k).ShowFlg Then DTM.MemoClosed(k)

        ' 表示エリアに収まるかのチェック
        DTM.Align(Me)

        ' Must be set before Close, because Close raises FormClosed, which reads xOK.
        xOK = True
        Me.Close()  ' Form3を閉じFrom3_Closeへ

    End Sub

    ''' <summary>
    ''' All cleanup happens in Form3_Closed.
    ''' </summary>
    Private Sub Btn_CANCEL_Click(ByVal sender As Object,
                            ByVal e As EventArgs) Handles Bt_CAN.Click
        Me.Close()
    End Sub

    '　Form3_Close処理
    Private Sub Form3_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed

        If Not CheckList.GetItemChecked(0) Then
            DTM.xMemoAtr(xI).Sort = 0
        End If

        DTM.xMemoAtr(xI).Edit = False

        ' キャンセル時で破棄メモの場合、Color再設定
        If xNew = True AndAlso xOK = False Then
            DTM.xMemoAtr(xI).Color = Color.Black
        End If

        ' Memo色の反映
        DTM.LabelDraw(xI)

        ' A cancelled edit of an existing memo skips both branches. Its stored attributes are
        ' untouched; LabelDraw above redraws the label from the stored colour, replacing the
        ' preview colours set in ColorSel_SelectedIndexChanged.
        If xOK Then
            '  改めてメモをCSV保存
            DTM.MemoSave()
        ElseIf xNew Then
            ' 途中キャンセルの場合、事前作成した新規定型文を完全消去
            DTM.DelNewStick(xI)
        End If

    End Sub

    Private Sub ColorSet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ColorSet.Click

        ' The dialog starts with the shared custom colours and the current background. Custom
        ' colours are written back only on OK, and the memo's colour is stored only when the edit
        ' dialog's OK is pressed.
        Using CC As New ColorDialog With {.CustomColors = DTM.xUserColor, .Color = TextBox.BackColor}
            If CC.ShowDialog() = DialogResult.OK Then
                TextBox.BackColor = CC.Color
                TextBox.ForeColor = DTM.PenColor(CC.Color)
                DTM.xUserColor = CC.CustomColors
            End If
        End Using

    End Sub

    '   Form3_Load時の処理
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = DTM.Icon

        '  Font変更によるコンボボックスの変更
        ColorSel.DrawMode = DrawMode.OwnerDrawFixed
        ' Item height is 70% of the OK button height.
        ColorSel.ItemHeight = CInt(Bt_OK.Height * 0.7)
        AddHandler ColorSel.DrawItem, AddressOf ColorSel_DrawItem

        ' テキストボックス先頭にカーソルを持ってくる
        TextBox.SelectionStart = 0
    End Sub

    '   色選択コンボボックスの変更
    Private Sub ColorSel_DrawItem(sender As Object, e As DrawItemEventArgs)
        Dim Drawstr As String
        Dim w As Single
        Dim f1, f2 As Font
        Dim SolBrush1, SolBrush2 As SolidBrush

        e.DrawBackground()
        With ColorSel
            If e.Index > -1 Then
                Drawstr = .Items(e.Index).ToString                      '項目リストを文字列で返す
            Else
                Drawstr = .Text                                         'ユーザーが入力した文字列
            End If
            ' Fonts and brushes are created and disposed on every item draw.
            f1 = New Font("Meiryo UI", 10.0!)
            f2 = New Font("MS Gothic", 12)
            SolBrush1 = New SolidBrush(SelectedColor(e.Index))          '色の設定
            SolBrush2 = New SolidBrush(e.ForeColor)                     '色の設定井！
            w = e.Graphics.MeasureString("■", f2).Width / 3            ' 文字列の幅の1/3指定
            e.Graphics.DrawString(Drawstr, f1, SolBrush2, e.Bounds.X + w, e.Bounds.Y) '色付けの指示
            e.Graphics.DrawString("■", f2, SolBrush1, e.Bounds.X, e.Bounds.Y + 2) '色付けの指示
            f1.Dispose()　　'読み込んだFONTの終了
            f2.Dispose()
            SolBrush1.Dispose()
            SolBrush2.Dispose()
            e.DrawFocusRectangle()　　　　　　　'フォーカス枠の設定
        End With
    End Sub

    ' 　色選択コンボボックスのインデックスが変わったら
    Private Sub ColorSel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColorSel.SelectedIndexChanged
        TextBox.BackColor = SelectedColor(ColorSel.SelectedIndex)
        TextBox.ForeColor = DTM.PenColor(TextBox.BackColor)
        ' Preview only: the label shows the new colours inverted at once.
        DTM.xMemoForm(xI).Label.ForeColor = TextBox.BackColor           ' 文字と背景色を反転
        DTM.xMemoForm(xI).Label.BackColor = TextBox.ForeColor
    End Sub

    '  テキストボックスのコントロールキー入力でチェックボックスを入力
    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox.KeyDown
        ' Ctrl plus the quote key inserts a ☐ at the caret.
        If e.KeyCode = Keys.OemQuotes AndAlso (e.Modifiers And Keys.Control) = Keys.Control Then
            TextBox.SelectedText = "☐"
        End If
    End Sub

    ' 色選択コンボボックスのindexが変わったら実行（色選択ボックスから色を選んだら）
    Private Function SelectedColor(ByVal index As Integer) As Color
        Select Case index
            Case 0
                Return DTM.xColor.Yellow
            Case 1
                Return DTM.xColor.Blue
            Case 2
                Return DTM.xColor.Green
            Case 3
                Return DTM.xColor.Pink
            Case 4
                Return DTM.xColor.Violet
            Case 5
                Return DTM.xColor.Orange
            Case 6
                Return DTM.xColor.Aqua
            Case 7
                Return DTM.xColor.Emerald
            Case 8
                Return DTM.xColor.Red
            Case 9
                Return DTM.xColor.White
            Case 10
                Return DTM.xColor.Navy
            Case 11
                Return DTM.xColor.Scarlet
            Case 12
                Return DTM.xColor.Olive
            Case 13
                Return DTM.xColor.LapisLazuli
            Case 14
                Return DTM.xColor.EverGreen
            Case 15
                Return DTM.xColor.Crimson
            Case 16
                Return DTM.xColor.Shion
            Case 17
                Return DTM.xColor.Brown
            Case Else
                Return DTM.xColor.Black
        End Select
    End Function
    Private Sub TextBox_DragEnter(sender As Object, e As DragEventArgs) Handles TextBox.DragEnter
        ' ドラッグされているデータがFileDropならマウスオーバー時にドロップを許可。 
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TextBox_DragDrop(sender As Object, e As DragEventArgs) Handles TextBox.DragDrop
        Dim File() As String, f As String, i As Integer
        File = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        For Each f In File
            i = TextBox.SelectionStart
            f = "file://" & f & vbCrLf
            TextBox.Text = TextBox.Text.Insert(TextBox.SelectionStart, f)
            TextBox.SelectionStart = i + f.Length
        Next

    End Sub

End Class

End Namespace
