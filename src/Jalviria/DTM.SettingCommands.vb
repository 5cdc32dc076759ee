' Handles the form's settings menus and controls: top/bottom margin menus, tab-width menus with a
' numeric control, an HTML search toggle, a file-watcher callback and component disposal. Margin
' setters check exactly one of four items, store the value on Memo.xMemo, then realign the memo
' screen. Tab widths are stored as four times the menu count. A tab menu click sets Nud_TAB, whose
' ValueChanged handler applies the width to the selected box.
Imports System.IO
Imports System.Drawing.Text
Imports System.Drawing.Printing

Namespace Jalviria
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------

#Region "ファイル更新監視"

#End Region

    'Windows フォーム デザイナーで必要です。

#Region "BOX初期设定--------------------------------------"

    ''' <summary>
    ''' Re-applying the stored bottom margin makes the checks match it; the value is also written
    ''' back and the screen realigned.
    ''' </summary>
    Private Sub 下限MI_Open(sender As Object, e As EventArgs) Handles 下限MI.DropDownOpening
        SetMarginB(Memo.xMemo.MarginB)
    End Sub

    Private Sub SetMarginT(v As Integer)
        上限0.Checked = False
        上限1.Checked = False
        上限2.Checked = False
        上限3.Checked = False
        ' A value outside 0–3 leaves every item unchecked but is still stored below.
        Select Case v
            Case 0
                上限0.Checked = True
            Case 1
                上限1.Checked = True
            Case 2
                上限2.Checked = True
            Case 3
                上限3.Checked = True
        End Select
        Memo.xMemo.MarginT = v
        Memo.AlignOnMemoScreen(Me, False)
    End Sub
    Private Sub SetMarginB(v As Integer)
        下限0.Checked = False
        下限1.Checked = False
        下限2.Checked = False
        下限3.Checked = False
        Select Case v
            Case 0
                下限0.Checked = True
            Case 1
                下限1.Checked = True
            Case 2
                下限2.Checked = True
            Case 3
                下限3.Checked = True
        End Select
        Memo.xMemo.MarginB = v
        Memo.AlignOnMemoScreen(Me, False)
    End Sub

    ''' <summary>
    ''' The count comes from the item name, e.g. TAB6 gives 6 and a stored width of 24.
    ''' </summary>
    Private Sub TAB_Click(sender As Object, e As EventArgs) Handles TAB2.Click, TAB4.Click, TAB6.Click, TAB8.Click
        Dim t As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim c As Integer = Integer.Parse(t.Name.Replace("TAB", ""))
        '
        If xBoxNum < 0 Then
            ' With no box selected, the default changes and boxes still on the old default follow
            ' it: default 16 becoming 24 updates boxes at 16, while boxes with other widths keep
            ' theirs.
            Dim v As Integer = xBoxIni.Tab
            Dim w As Integer = c * 4
            xBoxIni.Tab = w
            For i As Integer = 0 To BOXAMAX - 1
                '指定のTABと同じならすべて変更
                If xBox(i).Tab = v Then xBox(i).Tab = w
            Next i
        End If
        ' This raises ValueChanged only if the value actually changes.
        Nud_TAB.Value = c
    End Sub

    Private Sub TAB幅MI_Open(sender As Object, e As EventArgs) Handles TAB幅MI.DropDownOpening
        TAB2.Checked = False
        TAB4.Checked = False
        TAB6.Checked = False
        TAB8.Checked = False
        Dim c As Integer = xBoxIni.Tab
        If xBoxNum >= 0 Then c = xBox(xBoxNum).Tab
        ' Stored widths are the count times 4, so 8 marks TAB2.
        Select Case c
            Case 8 : TAB2.Checked = True
            Case 16 : TAB4.Checked = True
            Case 24 : TAB6.Checked = True
            Case 32 : TAB8.Checked = True
        End Select
    End Sub

    '----------------------------------------------------------------------
    Private Sub Btn_TAB_Click(sender As Object, e As EventArgs) Handles Nud_TAB.ValueChanged
        Dim n As Integer = xBoxNum
        Dim w As Integer = CInt(Nud_TAB.Value * 4)
        If n >= 0 Then
            xBox(n).Tab = w
            ' SetTAB runs only when the box's SetFont flag is set.
            If xBox(n).SetFont Then
                SetTAB(w)
            End If
        Else
            ' With no box selected, the control snaps back to the default divided by 4, e.g. 16
            ' gives 4.
            Nud_TAB.Value = CDec(xBoxIni.Tab) / 4
        End If
    End Sub
    '----------------------------------------------------------------------
    Private Sub Html検索MI_Click(sender As Object, e As EventArgs) Handles Html検索MI.Click
        xHtmlSearch = Html検索MI.Checked
        ' Clearing xSearched makes the next search start over under the new mode.
        xSearched = False
    End Sub

#End Region

    '----------------------------------------------------------------------
    Private Sub ExEditFileChanged(source As Object, e As FileSystemEventArgs)
        ' Calls within one second of the last handled one are dropped, collapsing bursts of
        ' watcher events.
        If (Now - xEditFile.LastCall).TotalSeconds < 1 Then Exit Sub
        xEditFile.LastCall = Now
        ' Reloads only while the current target is still the watched file; otherwise watching
        ' stops.
        If xTarget.File <> "" AndAlso xTarget.File = xEditFile.TargetFile Then
            Select Case e.ChangeType
                Case IO.WatcherChangeTypes.Changed
                    ReadTextFile("Unkown")
            End Select
        Else
            AbortWatcher(True)
        End If
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes the base disposal run even if disposing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
