' Plain value structures hold memo state shared across forms: per-memo attributes, global
' settings, the named palette, transparency, recolouring options, menu icons, and slots for line
' and timer forms. Form3 reads and writes MemoAtr elements in place through DTM.xMemoAtr(index),
' and reads MemoSetting through DTM.xMemo.
Option Explicit On
Option Strict On
Imports System.Drawing
Namespace garnetro
Friend Structure DotLine
    Dim Form As FormL
    Dim Used As Boolean
End Structure
''' <summary>
''' Attributes of one memo, edited by Form3 and indexed in parallel with the memo forms.
''' </summary>
Friend Structure MemoAtr
    ''' <summary>
    ''' Reset to 0 by Form3 when the Adjust check is off.
    ''' </summary>
    Dim Sort As Integer
    ''' <summary>
    ''' An empty value means the memo has not been stamped yet; Form3 fills it once on OK.
    ''' </summary>
    Dim CreateTime As String
    Dim Locate As System.Drawing.Point
    ''' <summary>
    ''' Used instead of Locate to place the editor when Hide is set.
    ''' </summary>
    Dim HidePos As System.Drawing.Point
    Dim Color As System.Drawing.Color
    Dim Adjust As Boolean
    Dim Hide As Boolean
    Dim ShowFlg As Boolean
    ''' <summary>
    ''' Checkbox state for the front setting, while TopMost is the value applied to the memo form.
    ''' </summary>
    Dim TopS As Boolean
    Dim TopMost As Boolean
    Dim fm3 As Form3            'Form3 Windowオブジェクト
    ''' <summary>
    ''' True while a Form3 is open for this memo; set in Show and cleared in Form3_Closed.
    ''' </summary>
    Dim Edit As Boolean         'Form3 Window表示中
    Dim Text As String          '定形文
    Dim dt As String            '実行時刻など
    Dim Up1s As Boolean      '上限1時間以内
    Dim ImgFlg As Boolean
    Dim Zoom As Single
    Dim ImgFile As String
    Dim Image As System.Drawing.Image
End Structure
Friend Structure ColorHSV  '色相、彩度、輝度(明度)
    Dim H As Integer
    Dim S As Integer
    Dim V As Integer
End Structure
Friend Structure MemoSetting  '各種設定事項
    Dim Plane As Integer
    ''' <summary>
    ''' Form3 treats an index equal to Max as a new memo slot.
    ''' </summary>
    Dim Max As Integer
    Dim Dpi As Integer
    Dim DpiWdA As Integer   '付箋間隔(Dpi)
    Dim DpiWdF As Integer   '付箋幅(Dpi)
    Dim WdMinA As Integer
    Dim WdMinF As Integer
    Dim StartY As Integer
    Dim EndY As Integer
    Dim Font As Font
    Dim FontColor As System.Drawing.Color
    Dim OrgStyle As Drawing.FontStyle
    ''' <summary>
    ''' Background colour of the last new memo confirmed with OK.
    ''' </summary>
    Dim LastColor As System.Drawing.Color
    Dim Offset As Integer
    Dim DirPath As String
    Dim DirPathCfg As String
    Dim UpdateTime As DateTime
    Dim URILen As Integer
    Dim MarginT As Integer
    Dim MarginB As Integer
End Structure
''' <summary>
''' Form3.SelectedColor maps combo indexes 0–17 to these fields in declaration order, with Black as
''' the fallback.
''' </summary>
Friend Structure MemoColor
    Dim Yellow As System.Drawing.Color
    Dim Blue As System.Drawing.Color
    Dim Green As System.Drawing.Color
    Dim Pink As System.Drawing.Color
    Dim Violet As System.Drawing.Color
    Dim Orange As System.Drawing.Color
    Dim Aqua As System.Drawing.Color
    Dim Emerald As System.Drawing.Color
    Dim Red As System.Drawing.Color
    Dim White As System.Drawing.Color
    Dim Navy As System.Drawing.Color
    Dim Scarlet As System.Drawing.Color
    Dim Olive As System.Drawing.Color
    Dim LapisLazuli As System.Drawing.Color
    Dim EverGreen As System.Drawing.Color
    Dim Crimson As System.Drawing.Color
    Dim Shion As System.Drawing.Color
    Dim Brown As System.Drawing.Color
    Dim Black As System.Drawing.Color
End Structure
Friend Structure Transparent
    Dim Used As Boolean
    Dim Memo As Double
    Dim Form As Double
End Structure
Friend Structure ReColor
    Dim Used As Boolean  '色が模様を決める
    Dim 画像付 As Boolean
    Dim 対象外 As Boolean
    Dim 白文字 As Boolean
    Dim NextHur As Single
    Dim AddHur As Single
    Dim Saturation As Single

End Structure
Friend Structure WeltazoTimer
    Dim Form As FormT
    Dim Used As Boolean
End Structure
Friend Structure FontAtr
    Dim Font As Font
    Dim Color As Color
    Dim OrgStyle As Drawing.FontStyle
End Structure
Friend Structure TsmiIcon 'メニューアイコン
    Dim 新規 As Image
    Dim 編集 As Image
    Dim 削除 As Image
    Dim 複製 As Image
    Dim CCLR As Image
    Dim PCLR As Image
    Dim 情報 As Image
    Dim CPAL As Image
    Dim CP1L As Image
    Dim CPnL As Image
    Dim CP1 As Image
    Dim CP2 As Image
    Dim CPFM As Image
    Dim 幅員 As Image
    Dim 上限 As Image
    Dim 下限 As Image
    Dim 下整列 As Image
    Dim 右整列 As Image
    Dim 整列 As Image
    Dim 前へ As Image
    Dim 次へ As Image
    Dim 再配色 As Image
    Dim 水平線 As Image
    Dim 垂直線 As Image
    Dim NFOL As Image  '新規フォルダ
    Dim KFOL As Image
    Dim UPD As Image
    Dim 別窓 As Image
    Dim NoIcon As Image
    Dim NoFile As Image  '存在しないファイル
    Dim EXE As Image     'アプリケーション
    Dim Pow As Image     'パワーシェル
    Dim URL As Image     'URL（ブラウザ）
    Dim FILE As Image    'アプリケーションではないファイル
    Dim 背景色 As Image    '背景色塗り替えスポイト
End Structure
End Namespace
