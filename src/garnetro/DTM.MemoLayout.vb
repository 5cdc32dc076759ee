' Lays out the memo windows along the right edge of the monitor, collapses and expands them, and
' renders each memo's label as colored text or a scaled image. Align is the entry point: it
' collapses the memos it will move, orders them through SortAdjustOnly or SortFreeOnly, stacks
' them into columns and then applies the coordinates. The sort helpers all append to the shared
' xSortI array at index xSortMax, so each caller resets xSortMax before sorting and reads xSortI
' back immediately afterwards. MemoOpened and MemoClosed swap each memo's Locate with the HidePos
' saved on opening. Both redraw through LabelDraw, which depends on SetLabelText and RectImage.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports System.Globalization

Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form
    'メモの設定データ群


#Region "整列・表示・非表示 関連"
    ''' <summary>
    ''' Stacks the Adjust memos top-down into columns that grow leftwards from the work-area right
    ''' edge, numbering their order in Sort. When forced, it also places every fixed memo in columns
    ''' to the left of them.
    ''' </summary>
    Friend Sub Align(f As System.Windows.Forms.Form, forced As Boolean, sort As Boolean)
        Dim i, j As Integer
        Dim startY, y, nx, rightX, W As Integer
        Dim max As Integer
        Dim bounds, DisplyArea As Rectangle
        Dim mostRightX, WN As Integer
        Dim tateS As Integer
        Dim tmpW As Integer
        Dim bottomX As Integer
        Dim nextY, BtateS As Integer
        ' Does nothing while a read is in progress or aligning is suspended, so any layout from a
        ' partially loaded memo list is skipped.
        If xReadBusy Or xStopAlign Then Exit Sub
        bounds = Screen.GetBounds(f) 'フォームのあるモニター全体
        ' mostRightX briefly holds the bottom of the whole monitor, including the taskbar; in the
        ' forced branch it is reused as the horizontal cursor for fixed memos.
        mostRightX = bounds.Y + bounds.Height '最も下の端
        DisplyArea = Screen.GetWorkingArea(f) 'フォームのあるモニターのタスクバー以外の範囲

        Dim leftX As Integer = DisplyArea.X
        Dim topY As Integer = DisplyArea.Y
        rightX = leftX + DisplyArea.Width
        bottomX = topY + DisplyArea.Height
        '非表示対象の非表示化
        For i = 0 To xMemo.Max - 1
            ' Memos are collapsed before they are measured, so the column math below uses
            ' collapsed heights. Memos whose 整列停止MI is checked stay open and are left where they
            ' are.
            If forced = True Or xMemoAtr(i).Adjust = True Then
                If xMemoAtr(i).ShowFlg = True Then
                    If xMemoForm(i).整列停止MI.Checked = False Then
                        MemoClosed(i)
                    End If
                End If
            End If
        Next
        ' max counts columns starting at 1; MarginT and MarginB are compared against it to choose
        ' each new column's top and bottom limits.
        max = 1
        W = 0
        ' Falls back to the work-area top when StartY would leave less than 12 px above the
        ' bottom, so a large StartY cannot push the first memo off screen.
        If topY + xMemo.StartY >= bottomX - 12 Then '最上部の開始位置
            tateS = topY '
        Else
            tateS = topY + xMemo.StartY '表示可能域すべてを使用
        End If
        startY = tateS
        y = startY
        ' When EndY is not below StartY, text columns end at the work-area bottom and image
        ' columns may run to the monitor bottom. Otherwise both limits come from EndY, and only
        ' the text limit is clamped to the work area.
        If xMemo.EndY <= xMemo.StartY Then
            nextY = bottomX
            WN = mostRightX
        Else
            nextY = topY + xMemo.EndY
            WN = nextY
            If nextY > bottomX Then
                nextY = bottomX
            End If
        End If
        '通常メモと非表示メモのソート
        nx = SortAdjustOnly(sort)
        'Adjustの対象メモの配置

        For i = 0 To xMemo.Max - 1
            ' Memos that are not placed in this pass end with Sort = 0; SortAdjustOnly treats any
            ' positive value as a rank to keep when sort is False.
            xMemoAtr(i).Sort = 0
        Next
        For j = 0 To nx - 1
            '通常メモ
            i = xSortI(j)
            xMemoAtr(i).Sort = j + 1
            ' Re-colouring walks the hue wheel by AddHur per memo in layout order, wrapping at
            ' 360. For example, NextHur 350 plus AddHur 30 gives 380, which becomes 20.
            If xReColor.Used = True Then
                If JudgeReColor(i) = True Then
                    xMemoAtr(i).Color = HSVtoRGB(xReColor.NextHur, xReColor.Saturation, 255)
                    xReColor.NextHur += xReColor.AddHur
                    If xReColor.NextHur >= 360 Then xReColor.NextHur -= 360
                    LabelDraw(i)
                End If
            End If
            '通常メモの水平位置
            If xMemoForm(i).Label.Image Is Nothing Then '文字列の場合
                tmpW = nextY
            Else '画像付きの場合
                tmpW = WN
            End If
            ' A memo that would cross the column limit starts a new column. Depending on the
            ' MarginT count, that column begins at StartY or at the very top of the work area.
            If y + xMemoForm(i).Height > tmpW Then
                max += 1
                If xMemo.MarginT = 0 OrElse max <= xMemo.MarginT Then '同一カラムマージン
                    y = startY '上部に
                Else '次のカラムマージンになった時
                    y = topY '画面上部に
                End If
                ' Once more than MarginB columns exist, later columns may use the full height down
                ' to the work-area or monitor bottom.
                If xMemo.MarginB <> 0 AndAlso max > xMemo.MarginB Then
                    nextY = bottomX
                    If topY + xMemo.EndY > bounds.Y + bounds.Height Then
                        WN = topY + xMemo.EndY
                    Else
                        WN = bounds.Y + bounds.Height
                    End If
                End If
                ' Each new column shifts left by WdMinA, the collapsed width of an Adjust memo.
                W += xMemo.WdMinA
            End If
            ' Right-aligns each memo within its column. For example, with rightX 1920 and a memo
            ' 150 wide, it lands at X 1770 in the first column and at X 1610 in the second when
            ' WdMinA is 160.
            xMemoAtr(i).Locate = New Point(rightX - xMemoForm(i).Width - W, y) '次の表示位置

            ' The computed slot becomes the collapsed position that MemoClosed restores later.
            xMemoAtr(i).HidePos = xMemoAtr(i).Locate
            y = y + xMemoForm(i).Height '次の表示位置
        Next

        tmpW = nextY
        '画面外に表示されないようにする
        '固定メモの配置

        If forced = True Then
            ' The column pitch for fixed memos is the wider of the two minimum widths, so either
            ' kind of collapsed memo fits.
            If xMemo.WdMinA > xMemo.WdMinF Then
                WN = xMemo.WdMinA
            Else
                WN = xMemo.WdMinF
            End If
            ' Fixed memos always start a fresh column, numbered after the last Adjust column.
            max += 1
            If xMemo.MarginT = 0 OrElse max <= xMemo.MarginT Then '同一カラムマージン
                y = startY '上部に
            Else '次のカラムマージンになった時
                y = topY '画面上部に
            End If
            If xMemo.MarginB <> 0 AndAlso max > xMemo.MarginB Then
                tmpW = bottomX
            End If
            ' Starts the first fixed column left of all Adjust columns, with an 8 px gap. For
            ' example, with rightX 1920, W 160, WdMinA 160 and WN 200, it starts at 1920 - 160 -
            ' 160 - 200 - 8 = 1392.
            mostRightX = rightX - W - xMemo.WdMinA - WN - 8
            For i = 0 To xMemo.Max - 1
                If xMemoAtr(i).Adjust = False Then
                    If y + xMemoForm(i).Height > tmpW Then
                        max += 1
                        If xMemo.MarginT = 0 OrElse max <= xMemo.MarginT Then '同一カラムマージン
                            y = startY '上部に
                        Else '次のカラムマージンになった時
                            y = topY '画面上部に
                        End If
                        If xMemo.MarginB <> 0 AndAlso max > xMemo.MarginB Then
                            tmpW = bottomX
                        End If

                        ' Each further fixed column moves left by the pitch plus 8 px. Once it
                        ' would start left of the work area, the loop stops and the fallback below
                        ' re-places every fixed memo.
                        mostRightX = mostRightX - WN - 8
                        If mostRightX < leftX Then
                            Exit For
                        End If
                    End If
                    xMemoAtr(i).Locate = New Point(mostRightX, y)
                    y = y + xMemoForm(i).Height + 8
                End If
            Next i
            '横方向に収まらないもの
            If mostRightX < leftX Then
                ' Fallback: the columns instead grow rightwards from the left edge of the work
                ' area, starting at the top.
                mostRightX = leftX
                y = topY
                BtateS = 0  '下部マージン用 縦位置
                ' nx is reused here as the larger of the two margin column counts.
                nx = xMemo.MarginT
                If xMemo.MarginB > xMemo.MarginT Then
                    nx = xMemo.MarginB
                End If
                ' Fixed columns may run right only up to tmpW. tmpW keeps room for the Adjust
                ' columns counted by the margins and is never less than two-thirds of the
                ' work-area width.
                tmpW = rightX - xMemo.WdMinA * nx - WN '下部マージン横位置閾値
                ' W is reused as the two-thirds point. For example, leftX 0 and rightX 1920 give
                ' 1280.
                W = leftX + (rightX - leftX) * 2 / 3
                If (xMemo.MarginT = 0 AndAlso xMemo.MarginB = 0) OrElse (tmpW < W) Then
                    tmpW = W
                End If
                For i = 0 To xMemo.Max - 1
                    If xMemoAtr(i).Adjust = False Then
                        If y + xMemoForm(i).Height > bottomX Then
                            mostRightX = mostRightX + WN + 8
                            ' When the columns pass the threshold, another layer starts back at
                            ' the left, offset by 16 px right and 8 px down per layer. This
                            ' produces a cascade instead of windows that overlap exactly.
                            If mostRightX > tmpW Then '下部マージン閾値超え
                                BtateS += 1
                                mostRightX = leftX + 16 * BtateS '新規位置
                            End If
                            y = topY + 8 * BtateS
                        End If
                        xMemoAtr(i).Locate = New Point(mostRightX, y)
                        y = y + xMemoForm(i).Height + 8
                    End If
                Next i
            End If
        End If
        '最終的な座標を適用
        For i = 0 To xMemo.Max - 1
            ' Nothing moves on screen until every slot has been computed. Unforced calls move only
            ' the Adjust memos.
            If (xMemoAtr(i).Adjust = True) OrElse (forced = True) Then
                xMemoForm(i).Location = xMemoAtr(i).Locate
            End If
        Next


        '通常メモにない色の場合
        If xReColor.Used = True AndAlso xReColor.対象外 = True Then

            ' When 対象外 is set, fixed memos are also re-coloured, continuing the same hue sequence
            ' in their left-to-right, top-to-bottom order.
            nx = SortFreeOnly()
            'ｆalseの場合の着色
            For j = 0 To nx - 1
                '通常メモ
                i = xSortI(j)
                If JudgeReColor(i) = True Then
                    xMemoAtr(i).Color = HSVtoRGB(xReColor.NextHur, xReColor.Saturation, 255)
                    xReColor.NextHur += xReColor.AddHur
                    If xReColor.NextHur >= 360 Then xReColor.NextHur -= 360
                    LabelDraw(i)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' A memo is recoloured unless it carries an image and 画像付 is off, or its label colour differs
    ''' from FontColor and 白文字 is off. The label colour checked is whatever the last LabelDraw left,
    ''' so edit mode and PenColor results affect the outcome.
    ''' </summary>
    Private Function JudgeReColor(i As Integer) As Boolean
        Dim R As Boolean
        '着色の対象かどうかの判断
        If xMemoAtr(i).ImgFlg = True AndAlso xReColor.画像付 = False Then
            R = False
        ElseIf xMemoForm(i).Label.ForeColor <> xMemo.FontColor AndAlso xReColor.白文字 = False Then
            '白文字メモだが着色しない場合
            R = False
        Else
            R = True
        End If
        Return R
    End Function
    ''' <summary>
    ''' Expands memo i. The position it had while collapsed is saved in HidePos, and the memo is
    ''' then redrawn at full size and kept inside the work area.
    ''' </summary>
    Friend Sub MemoOpened(i As Integer)
        Dim W As Rectangle
        Dim WorkW As Integer
        W = Screen.GetWorkingArea(xMemoForm(i)) 'フォームのあるモニターのタスクバー以外の範囲

        ' The width is captured before LabelDraw, so it is the width of the collapsed memo.
        WorkW = xMemoForm(i).Width

        xMemoAtr(i).ShowFlg = True '表示状態にする
        ' MemoClosed restores this saved position, so a memo that was pulled back onscreen while
        ' open returns to its column slot.
        xMemoAtr(i).HidePos = xMemoAtr(i).Locate

        ' An open memo is fully opaque; MemoClosed applies the configured memo opacity again.
        If xTransparency.Used = True Then
            xMemoForm(i).Opacity = 1
        End If
        LabelDraw(i)
        ' Shifts an Adjust memo right by the pre-redraw width minus WdMinA. For example, a width
        ' of 200 with WdMinA 160 moves it 40 px right.
        If xMemoAtr(i).Adjust = True AndAlso WorkW > xMemo.WdMinA Then
            xMemoAtr(i).Locate.X = xMemoForm(i).Location.X + WorkW - xMemo.WdMinA
            xMemoForm(i).Location = xMemoAtr(i).Locate
        End If
        If xMemoAtr(i).Adjust = True OrElse xMemoAtr(i).Hide = True Then
            '画面外に表示されないようにする
            If xMemoForm(i).Width < W.Width Then
                ' Clamps only memos that can move. A memo narrower than the work area is pulled
                ' back so its right edge meets the work-area edge, and a wider one is pinned to
                ' the left edge; the same rule applies vertically.
                If xMemoForm(i).Location.X + xMemoForm(i).Width > W.X + W.Width Then
                    xMemoAtr(i).Locate.X = W.X + W.Width - xMemoForm(i).Width
                End If
            Else
                xMemoAtr(i).Locate.X = W.X
            End If
            If xMemoForm(i).Height < W.Height Then
                If xMemoForm(i).Location.Y + xMemoForm(i).Height > W.Y + W.Height Then
                    xMemoAtr(i).Locate.Y = W.Y + W.Height - xMemoForm(i).Height
                End If
            Else
                xMemoAtr(i).Locate.Y = W.Y
            End If
        End If
        xMemoForm(i).Location = xMemoAtr(i).Locate  'ラベルの折り返し表示のため表示具間に表示
    End Sub
    ''' <summary>
    ''' Collapses memo i only if it is open, so repeated calls do not overwrite Locate twice. The
    ''' opacity is applied on every call.
    ''' </summary>
    Friend Sub MemoClosed(i As Integer)
        If xMemoAtr(i).ShowFlg = True Then
            ' Fixed memos without Hide keep their current position when closed, while Adjust and
            ' Hide memos go back to the slot saved on opening.
            If xMemoAtr(i).Adjust = True OrElse xMemoAtr(i).Hide = True Then
                xMemoAtr(i).Locate = xMemoAtr(i).HidePos
            End If
            xMemoAtr(i).ShowFlg = False
            LabelDraw(i)
        End If
        If xTransparency.Used = True Then
            xMemoForm(i).Opacity = xTransparency.Memo
        End If

    End Sub
    ''' <summary>
    ''' Orders the fixed memos, and any Adjust memos whose 整列停止MI is checked, into vertical bands
    ''' from left to right, each read top to bottom. Returns the count written to xSortI.
    ''' </summary>
    Private Function SortFreeOnly() As Integer
        Dim arrayI(), maxX, i As Integer
        Dim Lx, WN, y As Integer
        Dim Wx, diffX, rightX, WStep As Integer
        Dim max As Integer
        Dim Sorted() As Boolean
        ReDim arrayI(xMemo.Max)
        ReDim Sorted(xMemo.Max)
        xSortMax = 0

        max = 0
        WN = 0
        For i = 0 To xMemo.Max - 1
            If xMemoAtr(i).Adjust = False OrElse xMemoForm(i).整列停止MI.Checked = True Then
                max += 1
                Wx = xMemoAtr(i).Locate.X
                ' WN starts at 0, so it only moves for memos positioned left of X 0. Bands begin
                ' at the lowest such X or at 0.
                If Wx < WN Then WN = Wx
            End If
        Next i
        '横間隔
        If xMemo.WdMinA > xMemo.WdMinF Then
            WStep = xMemo.WdMinA
        Else
            WStep = xMemo.WdMinF
        End If
        y = 0
        rightX = WN
        ' Each pass widens the band limit by WStep and takes every unsorted memo whose horizontal
        ' centre lies left of it. For example, with WStep 160, a memo at X 300 with width 100 has
        ' centre 350 and is taken in the third band, whose limit is 480.
        Do While y < max
            WN = rightX
            rightX += WStep
            ' If adding WStep wraps the integer below its previous value, the loop stops; any
            ' memos not yet taken are left out of xSortI.
            If WN > rightX Then Exit Do 'オーバーフローによるエラー防止
            '横間隔以内のもの
            maxX = 0
            For i = 0 To xMemo.Max - 1
                If Sorted(i) = False Then
                    If xMemoAtr(i).Adjust = False OrElse xMemoForm(i).整列停止MI.Checked = True Then
                        Wx = xMemoAtr(i).Locate.X
                        Lx = Wx + xMemoForm(i).Width
                        diffX = (Wx + Lx) / 2 '水平位置の中間値
                        If diffX < rightX Then
                            arrayI(maxX) = i
                            Sorted(i) = True
                            y += 1
                            maxX += 1
                        End If
                    End If
                End If
            Next i
            ' Appends this band's memos in order of their top edge.
            SortByY(arrayI, maxX)
        Loop
        Return xSortMax
    End Function
    ''' <summary>
    ''' Orders the Adjust memos whose 整列停止MI is unchecked into columns from right to left, each read
    ''' top to bottom. Returns the count written to xSortI.
    ''' </summary>
    Private Function SortAdjustOnly(sort As Boolean) As Integer
        Dim arrayI(), maxX, i As Integer
        Dim Lx, WN, y As Integer
        Dim Wx, diffX, rightX, WStep As Integer
        Dim max As Integer
        Dim Sorted() As Boolean
        Dim i2 As Integer
        ReDim arrayI(xMemo.Max)
        ReDim Sorted(xMemo.Max)
        WStep = xMemo.WdMinA
        ' WN becomes the rightmost right edge among these memos, and the first column is measured
        ' back from it.
        For i = 0 To xMemo.Max - 1
            If xMemoAtr(i).Adjust = True AndAlso xMemoForm(i).整列停止MI.Checked = False Then
                max += 1
                Wx = xMemoAtr(i).Locate.X + xMemoForm(i).Width
                If WN < Wx Then WN = Wx
            End If
        Next i

        y = 0
        rightX = WN
        xSortMax = 0
        ' When sort is False, memos that already have a Sort rank keep that order and go first.
        ' Only memos without a rank are banded after them.
        If sort = False Then '前回のソートを使う場合
            Dim memosort(xMemo.Max) As Integer
            For i = 0 To xMemo.Max - 1
                If xMemoAtr(i).Adjust = True AndAlso xMemoAtr(i).Sort > 0 AndAlso xMemoForm(i).整列停止MI.Checked = False Then
                    memosort(i2) = i
                    Sorted(i) = True
                    y += 1
                    i2 += 1
                End If
            Next
            ' SortByOrder uses the previous rank values as keys, so the earlier sequence is
            ' reproduced without gaps.
            SortByOrder(memosort, i2)
        End If
        ' Each pass steps the column WdMinA to the left and takes the memos whose right edge is
        ' past the column midpoint. For example, with WN 1920 and WdMinA 160, the midpoint is
        ' 1840: a right edge of 1900 is taken now, while 1800 waits for the next midpoint at 1680.
        Do While y < max
            Wx = rightX
            rightX -= WStep '次の列の水平位置
            diffX = (rightX + Wx) / 2 '列の中間値
            ' Stops if subtracting WStep wrapped around, which would make the column move right.
            If rightX > Wx Then Exit Do 'オーバーフローによるエラー防止
            maxX = 0
            For i = 0 To xMemo.Max - 1 '列の間にあるものを探す
                '通常メモ
                If Sorted(i) = False AndAlso xMemoAtr(i).Adjust = True AndAlso xMemoForm(i).整列停止MI.Checked = False Then
                    Wx = xMemoAtr(i).Locate.X
                    Lx = Wx + xMemoForm(i).Width
                    If Lx > diffX Then '列の中間値より右端が大きいもの

                        arrayI(maxX) = i
                        Sorted(i) = True
                        y += 1
                        maxX += 1
                    End If
                End If
            Next
            SortByY(arrayI, maxX)
        Loop
        Return xSortMax
    End Function
    ''' <summary>
    ''' Sorts the first max indices by the top edge of their Locate and appends them to xSortI.
    ''' </summary>
    Private Sub SortByY(arrayI() As Integer, max As Integer)
        Dim Lx(), i As Integer
        ReDim Lx(max)
        For i = 0 To max - 1
            Lx(i) = xMemoAtr(arrayI(i)).Locate.Y
        Next i
        SortAndAppend(arrayI, max, Lx)
    End Sub
    ''' <summary>
    ''' Sorts the first max indices by the left edge of their Locate and appends them to xSortI.
    ''' </summary>
    Private Sub SortByX(arrayI() As Integer, max As Integer)
        Dim Lx(), i As Integer
        ReDim Lx(max)
        For i = 0 To max - 1
            Lx(i) = xMemoAtr(arrayI(i)).Locate.X
        Next i
        SortAndAppend(arrayI, max, Lx)
    End Sub
    ''' <summary>
    ''' Sorts the first max indices by their previous Sort rank and appends them to xSortI.
    ''' </summary>
    Private Sub SortByOrder(arrayI() As Integer, max As Integer)
        Dim Lx(), i As Integer
        ReDim Lx(max)
        For i = 0 To max - 1
            Lx(i) = xMemoAtr(arrayI(i)).Sort
        Next i
        SortAndAppend(arrayI, max, Lx)
    End Sub
    ''' <summary>
    ''' Selection sort in ascending key order that swaps the keys and the memo indices in step, then
    ''' appends the indices to xSortI from xSortMax. With max 0 or 1 the sort loop does not run, and
    ''' at most one index is appended.
    ''' </summary>
    Private Sub SortAndAppend(aI() As Integer, max As Integer, Lx() As Integer)
        Dim i, j, K As Integer
        For K = 0 To max - 2
            j = Lx(K)
            i = K
            For h As Integer = K + 1 To max - 1
                If Lx(h) < j Then
                    j = Lx(h)
                    i = h
                End If
            Next h
            j = Lx(K)
            Lx(K) = Lx(i)
            Lx(i) = j
            j = aI(K)
            aI(K) = aI(i)
            aI(i) = j
        Next K
        ' xSortMax is shared state: callers must zero it before the first append, and xSortI must
        ' have room for xMemo.Max entries.
        For i = 0 To max - 1
            xSortI(xSortMax) = aI(i)
            xSortMax += 1
        Next
    End Sub
    ''' <summary>
    ''' Collapses the fixed memos and stacks the fixed ones that overlap memo x horizontally and
    ''' start at or below its top into one column at x's left edge. They are placed with 8 px gaps,
    ''' in their current vertical order.
    ''' </summary>
    Friend Sub AlignUnderThis(x As Integer)
        '指定位置のメモの下に密着してに整列

        Dim j, max, i, sameY, leftX, rightX, y As Integer
        Dim arrayI() As Integer
        Dim x1 As Integer
        ReDim arrayI(xMemo.Max)
        max = 0
        xSortMax = 0

        y = xMemoAtr(x).Locate.Y
        leftX = xMemoAtr(x).Locate.X
        rightX = leftX + xMemoForm(x).Width
        ' Only fixed memos are collected. If x itself is fixed it meets the test, so it is
        ' re-placed at its own position as the first entry.
        For j = 0 To xMemo.Max - 1
            If xMemoAtr(j).Adjust = False Then
                If xMemoAtr(j).ShowFlg = True Then
                    MemoClosed(j)
                End If
                sameY = xMemoAtr(j).Locate.Y
                x1 = xMemoAtr(j).Locate.X
                i = x1 + xMemoForm(j).Width
                '実体 画像の場合は小さいラベルが表示される
                If x1 <= rightX AndAlso i >= leftX AndAlso sameY >= y Then
                    '指定ウィンドウの下にあるラベルが対象
                    arrayI(max) = j
                    max += 1
                End If
            End If
        Next
        ' xSortI now holds the collected memos from top to bottom; the loop below reads them back
        ' from index 0.
        SortByY(arrayI, max)
        leftX = xMemoAtr(x).Locate.X '開始位置
        rightX = xMemoAtr(x).Locate.Y
        ' rightX is reused as the running Y position. Below an Adjust memo the column starts 16 px
        ' under its bottom edge.
        If xMemoAtr(x).Adjust = True Then
            rightX += xMemoForm(x).Height + 16
        End If
        For i = 0 To max - 1
            j = xSortI(i)
            xMemoAtr(j).Locate = New Point(leftX, rightX)
            xMemoForm(j).Location = xMemoAtr(j).Locate 'ラベルの折り返し表示のため表示具間に表示
            rightX = rightX + xMemoForm(j).Height + 8
        Next
    End Sub
    ''' <summary>
    ''' Mirror of AlignUnderThis: fixed memos that overlap memo x vertically and start at or right
    ''' of its left edge are lined up in a row at x's top. They are placed with 8 px gaps, in their
    ''' current horizontal order.
    ''' </summary>
    Friend Sub AlignRightThis(x As Integer)
        '指定位置のメモの右に密着して整列

        Dim j, max, i, sameY, leftX, rightX, y As Integer
        Dim arrayI() As Integer
        Dim x1 As Integer
        ReDim arrayI(xMemo.Max)
        max = 0
        xSortMax = 0

        leftX = xMemoAtr(x).Locate.X
        y = xMemoAtr(x).Locate.Y
        ' Here rightX holds the bottom edge of memo x, used for the vertical-overlap test.
        rightX = y + xMemoForm(x).Height
        For j = 0 To xMemo.Max - 1
            If xMemoAtr(j).Adjust = False Then
                If xMemoAtr(j).ShowFlg = True Then
                    MemoClosed(j)
                End If
                x1 = xMemoAtr(j).Locate.X
                sameY = xMemoAtr(j).Locate.Y
                i = sameY + xMemoForm(j).Height
                '実体 画像の場合は小さいラベルが表示される
                If sameY <= rightX AndAlso i >= y AndAlso x1 >= leftX Then
                    '指定ウィンドウの右にあるラベルが対象
                    arrayI(max) = j
                    max += 1
                End If
            End If
        Next
        SortByX(arrayI, max)
        leftX = xMemoAtr(x).Locate.X '開始位置
        rightX = xMemoAtr(x).Locate.Y
        If xMemoAtr(x).Adjust = True Then
            ' An Adjust anchor is skipped by starting the row 8 px past its right edge; rightX now
            ' carries the row's Y.
            leftX += xMemoForm(x).Width + 8
        End If
        For i = 0 To max - 1
            j = xSortI(i)
            xMemoAtr(j).Locate = New Point(leftX, rightX)
            xMemoForm(j).Location = xMemoAtr(j).Locate 'ラベルの折り返し表示のため表示具間に表示
            leftX = leftX + xMemoForm(j).Width + 8
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds memo i's appearance for its current state. This covers colours, the three one-pixel
    ''' frame lines, a text or scaled-image label, the collapsed width, topmost, menu state and edit
    ''' colours, and finally moves the form to Locate.
    ''' </summary>
    Friend Sub LabelDraw(i As Integer)
        Dim ColMin, ColMax As Color
        Dim nw, tate, r, g, b As Integer
        Dim W As Single
        Dim label_graphic As Graphics
        Dim NewImage As Bitmap
        Dim SRect As Rectangle
        Dim L_graphic As Graphics
        Dim NewImage_L As Bitmap
        Dim siz As Size
        xMemoForm(i).SuspendLayout()
        xMemoForm(i).AutoSize = True '文字サイズ=表示サイズへ同期
        xMemoForm(i).Label.AutoSize = False '従属してるためAutosizeできない
        ' This ForeColor is replaced by PenColor a few lines down, so a label's text colour
        ' normally equals FontColor only if PenColor returns that.
        xMemoForm(i).Label.ForeColor = xMemo.FontColor
        ColMin = xMemoAtr(i).Color
        xMemoForm(i).Label.BackColor = ColMin
        '        枠線及び作業枠の色----------------------------
        xMemoForm(i).Label.ForeColor = PenColor(ColMin)

        ' ColMax is the memo colour darkened to 62.5 %. ColMin is lightened by 37.5 % of the
        ' distance to 255. For example, (160, 80, 0) gives dark (100, 50, 0) and light (196, 146,
        ' 96).
        r = ColMin.R * 0.625
        g = ColMin.G * 0.625
        b = ColMin.B * 0.625
        ColMax = Color.FromArgb(r, g, b)
        r = (255 - ColMin.R) * 0.375
        g = (255 - ColMin.G) * 0.375
        b = (255 - ColMin.B) * 0.375
        ColMin = Color.FromArgb(ColMin.R + r, ColMin.G + g, ColMin.B + b)
        ' The form background shows as the dark outer frame. PicB1 (top) and PicB2 (left) are
        ' light and PicB3 (right) is dark, which gives a bevel.
        xMemoForm(i).BackColor = ColMax
        xMemoForm(i).PicB1.BackColor = ColMin
        xMemoForm(i).PicB2.BackColor = ColMin
        xMemoForm(i).PicB3.BackColor = ColMax
        ' A label image whose width differs from the source is a scaled or cropped copy owned by
        ' the label, so it is disposed before being replaced. A label showing the source bitmap
        ' itself is left alone.
        If xMemoAtr(i).ImgFlg = True AndAlso
        xMemoForm(i).Label.Image IsNot Nothing Then
            If xMemoForm(i).Label.Image.Width <> xMemoAtr(i).Image.Width Then
                xMemoForm(i).Label.Image.Dispose() '一応明示的に廃棄
            End If
        End If
        xMemoForm(i).Label.Font = xMemo.Font
        ' Text mode is used for memos without an image and also for collapsed Hide memos, which
        ' show only their one-line summary.
        If xMemoAtr(i).ImgFlg = False OrElse
                ((xMemoAtr(i).Hide = True) AndAlso (xMemoAtr(i).ShowFlg = False)) Then
            xMemoForm(i).Label.Image = Nothing
            SetLabelText(i)
            ' Raises the label by xMemo.Offset so the text sits against the one-pixel top line.
            xMemoForm(i).Label.Location = New Point(0, 1 - xMemo.Offset)
            If xMemoAtr(i).Adjust = True Then
                ' The minimum width keeps a collapsed memo at least as wide as its column pitch.
                xMemoForm(i).Label.MinimumSize = New Size(xMemo.WdMinA, 1)
            Else
                xMemoForm(i).Label.MinimumSize = New Size(xMemo.WdMinF, 1)
            End If
            siz = xMemoForm(i).Label.PreferredSize
            xMemoForm(i).PicB1.Size = New Size(siz.Width, 1)
            xMemoForm(i).PicB2.Size = New Size(1, siz.Height + 1 - xMemo.Offset)
            xMemoForm(i).PicB3.Size = New Size(1, siz.Height + 1 - xMemo.Offset)
            xMemoForm(i).Label.SendToBack()
            ' In text mode the image-delete item is shown only while a Zoom value is set.
            If xMemoAtr(i).Zoom = 0 Then
                xMemoForm(i).画像削除MI.Visible = False
            Else
                xMemoForm(i).画像削除MI.Visible = True
            End If
        Else
            ' W is the zoom percentage. A collapsed Adjust memo is scaled to exactly WdMinA wide:
            ' for example, an 800×600 image with WdMinA 160 gives 20 %, or 160×120.
            tate = xMemoAtr(i).Image.Height
            nw = xMemoAtr(i).Image.Width
            W = xMemoAtr(i).Zoom
            If xMemoAtr(i).Adjust = True AndAlso xMemoAtr(i).ShowFlg = False Then
                W = xMemo.WdMinA / xMemoAtr(i).Image.Width * 100
            End If
            nw = nw * (W / 100)
            tate = tate * (W / 100)
            ' Sizes of 3 px or less become 4 px, so the edge strips copied below always have
            ' source pixels.
            If nw <= 3 Then nw = 4
            If tate <= 3 Then tate = 4

            ' At 100 % the source bitmap is shown directly and nothing is created or disposed.
            If nw = xMemoAtr(i).Image.Width Then
                xMemoForm(i).Label.Image = xMemoAtr(i).Image
            Else
                '台紙作成
                NewImage = New Bitmap(nw, tate)
                ' The image is rendered twice, with bilinear and with high-quality bicubic
                ' interpolation. Strips from the bilinear copy are then drawn over the borders of
                ' the bicubic copy, which is the one the label keeps.
                label_graphic = Graphics.FromImage(NewImage)
                label_graphic.InterpolationMode =
                    Drawing2D.InterpolationMode.Bilinear
                label_graphic.DrawImage(xMemoAtr(i).Image,
                            0, 0, nw, tate)
                '背景設定
                NewImage_L = New Bitmap(nw, tate)
                L_graphic = Graphics.FromImage(NewImage_L)
                L_graphic.InterpolationMode =
                    Drawing2D.InterpolationMode.HighQualityBicubic
                L_graphic.DrawImage(xMemoAtr(i).Image,
                    0, 0, nw, tate)
                '上下左右の縁取り作成
                If nw < xMemoAtr(i).Image.Width Then 'Bilinear部分の幅
                    ' When shrinking, the left 2 px column and top 2 px row of the bicubic result
                    ' are replaced.
                    SRect = New Rectangle(0, 0, 2, tate)
                    L_graphic.DrawImage(NewImage, 0, 0, SRect, GraphicsUnit.Pixel)
                    SRect = New Rectangle(0, 0, nw, 2)
                    L_graphic.DrawImage(NewImage, 0, 0, SRect, GraphicsUnit.Pixel)
                Else
                    ' When enlarging, the bilinear copy's last column and row are first
                    ' overwritten with its second-to-last ones. Then 3 px strips on the left and
                    ' top and 4 px strips on the right and bottom are copied onto the bicubic
                    ' image.
                    SRect = New Rectangle(nw - 2, 0, 1, tate)
                    label_graphic.DrawImage(NewImage, nw - 1, 0, SRect, GraphicsUnit.Pixel)
                    SRect = New Rectangle(0, tate - 2, nw, 1)
                    label_graphic.DrawImage(NewImage, 0, tate - 1, SRect, GraphicsUnit.Pixel)
                    SRect = New Rectangle(0, 0, 3, tate)
                    L_graphic.DrawImage(NewImage, 0, 0, SRect, GraphicsUnit.Pixel)
                    SRect = New Rectangle(0, 0, nw, 3)
                    L_graphic.DrawImage(NewImage, 0, 0, SRect, GraphicsUnit.Pixel)
                    SRect = New Rectangle(nw - 4, 0, 4, tate)
                    L_graphic.DrawImage(NewImage, nw - 4, 0, SRect, GraphicsUnit.Pixel)
                    SRect = New Rectangle(0, tate - 4, nw, 4)
                    L_graphic.DrawImage(NewImage, 0, tate - 4, SRect, GraphicsUnit.Pixel)
                End If

                ' The label takes ownership of NewImage_L; the intermediate bitmap and both
                ' Graphics objects are disposed right after.
                xMemoForm(i).Label.Image = NewImage_L

                label_graphic.Dispose()
                L_graphic.Dispose()
                NewImage.Dispose()
            End If
            SetLabelText(i)
            ' In image mode the frame lines shrink to 1×1 and the label is brought in front of
            ' them, so the image fills the whole form.
            xMemoForm(i).Label.Location = New Point(0, 0)
            xMemoForm(i).Label.MinimumSize = New Size(1, 1)
            siz = New Size(nw, tate)
            xMemoForm(i).PicB1.Size = New Size(1, 1)
            xMemoForm(i).PicB2.Size = New Size(1, 1)
            xMemoForm(i).PicB3.Size = New Size(1, 1)
            xMemoForm(i).Label.BringToFront()
            xMemoForm(i).画像削除MI.Visible = True

        End If  'If Image
        xMemoForm(i).Label.Size = siz
        xMemoForm(i).PicB1.Location = New Point(0, 0)
        xMemoForm(i).PicB2.Location = New Point(0, 0)
        xMemoForm(i).PicB3.Location = New Point(siz.Width - 1, 1)

        ' A collapsed Adjust memo has a fixed width of WdMinA and takes its height from the
        ' preferred layout, with the right frame line moved to the new edge.
        If xMemoAtr(i).Adjust = True AndAlso xMemoAtr(i).ShowFlg = False Then
            xMemoForm(i).AutoSize = False '固定化のために必要
            xMemoForm(i).Size = New Size(xMemo.WdMinA, xMemoForm(i).PreferredSize.Height)
            xMemoForm(i).PicB3.Location = New Point(xMemo.WdMinA - 1, 1)
        End If
        xMemoForm(i).Location = xMemoAtr(i).Locate 'ラベルの折り返し表示のため表示具間に表示
        xMemoForm(i).前面表示MI.Checked = xMemoAtr(i).TopMost
        ' TopMost is assigned only when it differs from the stored flag.
        If xMemoForm(i).TopMost <> xMemoAtr(i).TopMost Then
            xMemoForm(i).TopMost = xMemoAtr(i).TopMost
        End If
        ' Stopping alignment applies only to Adjust memos, so a fixed memo always has the item
        ' disabled and unchecked.
        If xMemoAtr(i).Adjust = True Then
            xMemoForm(i).整列停止MI.Enabled = True
        Else
            xMemoForm(i).整列停止MI.Enabled = False
            xMemoForm(i).整列停止MI.Checked = False
        End If
        ' Edit mode inverts the label: the memo colour becomes the text colour on a black
        ' background.
        If xMemoAtr(i).Edit = True Then
            xMemoForm(i).Label.ForeColor = xMemoForm(i).Label.BackColor
            xMemoForm(i).Label.BackColor = Color.Black
        End If

        xMemoForm(i).ResumeLayout()

        ' Cropping runs after ResumeLayout because it needs the final form size.
        If CropMI.Checked AndAlso xMemoForm(i).Label.Image IsNot Nothing Then
            RectImage(i)
        End If
        ' Processes pending window messages so the redrawn memo is painted before the caller
        ' continues.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' When the form is smaller than the label image, the image is replaced by a centred crop the
    ''' size of the form. For example, a 160×100 form over a 200×150 image keeps the region from
    ''' (20, 25).
    ''' </summary>
    Private Sub RectImage(i As Integer)
        Dim MW, MH, IW, IH, CX, CY As Integer
        Dim rect As Rectangle
        Dim Crop As Bitmap
        MW = xMemoForm(i).Width
        MH = xMemoForm(i).Height
        IW = xMemoForm(i).Label.Image.Width
        IH = xMemoForm(i).Label.Image.Height
        If MW < IW OrElse MH < IH Then
            CX = 0
            If MW < IW Then
                ' A dimension that already fits keeps offset 0. The crop still takes the form's
                ' size, so it can extend past the image on that side.
                CX = (IW - MW) / 2
            End If
            CY = 0
            If MH < IH Then
                CY = (IH - MH) / 2
            End If
            rect = New Rectangle(CX, CY, MW, MH)
            Crop = New Bitmap(MW, MH)
            Using gg As Graphics = Graphics.FromImage(Crop)
                gg.DrawImage(xMemoForm(i).Label.Image, 0, 0, rect, GraphicsUnit.Pixel)
            End Using


            ' Disposes the previous label image only when it is a copy; the source bitmap is never
            ' disposed here.
            If xMemoForm(i).Label.Image.Width <> xMemoAtr(i).Image.Width AndAlso xMemoForm(i).Label.Image IsNot Nothing Then
                xMemoForm(i).Label.Image.Dispose() '一応明示的に廃棄
            End If
            xMemoForm(i).Label.Image = Crop
            xMemoForm(i).Label.Size = Crop.Size

        End If
    End Sub
    ''' <summary>
    ''' Builds the label text for memo i, shortening URLs and file references line by line. A
    ''' collapsed Hide memo gets only its first line with a marker.
    ''' </summary>
    Private Sub SetLabelText(i As Integer)
        Dim c As Integer
        Dim Mojiretsu() As String
        Dim k As Integer
        Dim S As String
        Dim tmp, tmp2 As String
        Dim regex1, tRegexF, tRegex2 As Regex
        Dim uriFlag As Boolean
        Dim idn As IdnMapping
        Dim URLlen As Integer
        ' Text without "://" skips all URL processing, and its original line breaks are kept.
        If xMemoAtr(i).Text.Contains("://") = False Then
            '（メモ内容にURL記述がない場合）
            S = xMemoAtr(i).Text
        Else
            S = ""
            ' uriFlag is False only for an open Hide memo. Then URLs are neither shortened by path
            ' depth nor changed from https to http.
            uriFlag = Not (xMemoAtr(i).Hide = True AndAlso
            xMemoAtr(i).ShowFlg = True)
            '■URL正規表現の宣言
            regex1 = New Regex("(http|https|ftp)://[^ \t" &
                               "!""#$%&'()\*\+\-\.,\/" &
                               ":;<=>?@\[\\\]" &
                               "^_`{|}~].+?(?=\s|$)")
            '■ローカルファイル用正規表現の宣言（判定用）
            tRegexF = New Regex("file://\S.+(?=$)")
            '■Box用正規表現の宣言（判定用）
            tRegex2 = New Regex("Box://\S.+(?=$)")
            ' Carriage returns are dropped and one trailing line feed is removed, so a final
            ' newline does not produce an extra empty line.
            tmp = xMemoAtr(i).Text.Replace(vbCr, "")
            If tmp.EndsWith(vbLf) _
                Then tmp = tmp.Remove(tmp.Length - 1)
            Mojiretsu = tmp.Split(CChar(vbLf))
            idn = New IdnMapping
            ' The three extra slashes cover the two in "://" and the one after the host, so URILen
            ' counts the path segments that are kept.
            URLlen = xMemo.URILen + 3
            For Each moji As String In Mojiretsu
                If moji.Contains("://") = False Then
                    'ただの文のとき
                    S &= moji & vbLf
                Else
                    'URL文の時
                    tmp = regex1.Match(moji).ToString
                    If tmp <> "" Then
                        'httpから始まるURLのとき
                        '国際化ドメイン名
                        If tmp.Contains("://xn--") Then
                            '            イレギュラー・アドレスの時例外が発生
                            'この場合、変換をあきらめ「xn--」を「Xn--」に変換する
                            '  Uriクラスを使った正規URLかどうか判断する
                            Try
                                ' Uri extracts the host and IdnMapping converts its Punycode
                                ' labels to Unicode. The URL is then matched again from the
                                ' rewritten line.
                                Dim TU As Uri = New Uri(tmp)
                                moji = moji.Replace(TU.Host, idn.GetUnicode(TU.Host))
                                tmp = regex1.Match(moji).ToString
                            Catch ex As Exception
                                moji = moji.Replace(tmp, tmp.Replace("://xn--", "://Xn--"))
                                tmp = tmp.Replace("://xn--", "://Xn--")
                            End Try
                        End If
                        ' Percent-escapes are decoded and the decoded form replaces the URL inside
                        ' the line.
                        tmp2 = Uri.UnescapeDataString(tmp)
                        moji = moji.Replace(tmp, tmp2)
                        '      スラッシュ込みの文字数
                        k = 0
                        c = 0
                        If uriFlag = True Then
                            Do While k < tmp2.Length
                                k = tmp2.IndexOf("/", k + 1)
                                If k < 0 Then Exit Do
                                c += 1
                                If c >= URLlen Then Exit Do
                            Loop
                        End If
                        ' Truncation happens only while the memo is collapsed and the URL actually
                        ' has that many slashes.
                        If xMemoAtr(i).ShowFlg = False AndAlso c >= URLlen Then
                            tmp = tmp2.Substring(0, k + 1)
                        Else
                            tmp = tmp2
                        End If
                        ' The query and the fragment are cut from the displayed form; a "?" or "#"
                        ' at index 0 is ignored.
                        c = tmp.IndexOf("?")
                        If c > 0 Then tmp = tmp.Substring(0, c)
                        c = tmp.IndexOf("#")
                        If c > 0 Then tmp = tmp.Substring(0, c)
                        If uriFlag = True Then
                            S &= moji.Replace(tmp2, tmp.Replace("https://", "http://"))
                        Else
                            S &= moji.Replace(tmp2, tmp)
                        End If
                        S &= vbLf
                    Else
                        '■ローカルファイルパスの時フルパスから相対パスに置き換える
                        tmp = tRegexF.Match(moji).ToString
                        '·http以外のとき（置き換えるパスがある場合）
                        If tmp <> "" Then
                            ' For an executable, everything after ".exe " is dropped, so
                            ' command-line arguments are not shown.
                            c = tmp.IndexOf(".exe ", StringComparison.OrdinalIgnoreCase)
                            If c >= 0 Then tmp = tmp.Substring(0, c + 4)
                            c = tmp.LastIndexOf("\")
                            If c < 0 Then c = 6
                            tmp2 = "▶" & tmp.Substring(c + 1)
                            S &= moji.Replace(tmp, tmp2) & vbLf
                        Else
                            'Boxファイルの時txt拡張子を取り除く
                            tmp = tRegex2.Match(moji).ToString
                            If tmp <> "" Then
                                c = tmp.LastIndexOf("\")
                                If c < 0 Then c = 5
                                tmp2 = "◀" & tmp.Substring(c + 1)
                                moji = moji.Replace(tmp, tmp2)
                                S &= Regex.Replace(moji, "\.txt$", "", RegexOptions.IgnoreCase) & vbLf
                            Else
                                'それ以外（置き換えるパスがない場合）
                                S &= moji & vbLf
                            End If
                        End If
                    End If
                End If
            Next moji
            ' Every processed line ended in a line feed, so the result uses CR LF breaks and ends
            ' with one.
            S = S.Replace(vbLf, vbCrLf)
        End If

        '1行のみ表示（メモが非表示中のときのみ）
        If xMemoAtr(i).Hide = True AndAlso xMemoAtr(i).ShowFlg = False Then
            ' A collapsed Hide memo shows only the text before the first carriage return, marked ▽
            ' for an image memo and ▼ otherwise.
            Mojiretsu = S.Split(CChar(vbCr))
            If xMemoAtr(i).ImgFlg = True Then
                S = "▽" & Mojiretsu(0)
            Else
                S = "▼" & Mojiretsu(0)
            End If
        End If
        ' Tabs are shown as a visible "»" followed by two spaces.
        S = S.Replace(Chr(9), "»  ")
        ' An empty text becomes one space, which keeps the label at a text-line height.
        If S = "" Then
            S = " "
        End If
        InitDT(S, i)
        xMemoForm(i).Label.Text = S
    End Sub
#End Region
End Class
End Namespace
