' Declares the value types the program shares: per-memo attributes, the memo colour palette, slots
' for managed windows, font and recolour settings, transparency values, images and general
' settings. Form3 writes MemoAtr fields through xMemoAtr(i), takes palette entries from xColor,
' and uses xMemo's Max and LastColor. Form3 treats the slot index equal to MemoSetting.Max as the
' memo being created. Being structures, these are copied on assignment, so a change must be made
' on the stored element; changing a local copy leaves the stored value as it was.
Namespace Jalviria
#Region "データ型定義"
    ''' <summary>付箋の属性</summary>
    Friend Structure MemoAtr
        ''' <summary>作成時間</summary>
        Friend CreateTime As String
        ''' <summary>位置</summary>
        Friend Locate As Point
        ''' <summary>消去前の位置</summary>
        Friend HidePos As Point
        ''' <summary>背景色</summary>
        Friend Color As Color
        ''' <summary>幅自動調整</summary>
        Friend Adjust As Boolean
        ''' <summary>隠す</summary>
        Friend Hide As Boolean
        ''' <summary>隠す時に前面</summary>
        Friend ShowFlg As Boolean
        ''' <summary>常に前面</summary>
        Friend TopMost As Boolean
        ''' <summary>トップメモ</summary>
        Friend Top As Boolean
        ''' <summary>メモ詳細</summary>
        Friend fm3 As Form3
        ''' <summary>編集中</summary>
        Friend Edit As Boolean

        ''' <summary>文書(内部LF)</summary>
        Friend Text As String
        ''' <summary>画像付</summary>
        Friend ImgFlg As Boolean
        ''' <summary>画像拡大率</summary>
        Friend Zoom As Single
        ''' <summary>画像ファイル名</summary>
        Friend ImgFile As String
        ''' <summary>画像</summary>
        Friend Image As Image
    End Structure

    ''' <summary>付箋色</summary>
    Friend Structure MemoColor
        ''' <summary>
        ''' Form3.SelectedColor maps colour-list positions 0 to 17 to Yellow through Brown by field
        ''' name, so adding a colour here also needs a new Case there.
        ''' </summary>
        Friend Yellow As Color
        Friend Blue As Color
        Friend Green As Color
        Friend Pink As Color
        Friend Violet As Color
        Friend Orange As Color
        Friend Aqua As Color
        Friend Emerald As Color
        Friend Red As Color
        Friend White As Color
        Friend Navy As Color
        Friend Scarlet As Color
        Friend Olive As Color
        Friend LapisLazuli As Color
        Friend EverGreen As Color
        Friend Crimson As Color
        Friend Shion As Color
        Friend Brown As Color
        ''' <summary>
        ''' Black has no list position: SelectedColor returns it for any unmatched index, and Form3
        ''' gives it to a new memo whose edit is cancelled.
        ''' </summary>
        Friend Black As Color
    End Structure

    ''' <summary>管理用構造体</summary>
    Friend Structure WeltazoTimer
        Public Form As FormT
        ''' <summary>
        ''' Used marks the slot as taken. Because WeltazoTimer is a structure, set Used on the
        ''' stored element, not on a copy taken out of it.
        ''' </summary>
        Public Used As Boolean
    End Structure

    ''' <summary>管理用構造体</summary>
    Friend Structure DotLine
        ''' <summary>
        ''' The same value-type rule as WeltazoTimer applies: set Used on the stored element, not
        ''' on a local copy.
        ''' </summary>
        Public Form As FormL
        Public Used As Boolean
    End Structure

    ''' <summary>フォント属性</summary>
    Friend Structure FontAtr
        ''' <summary>
        ''' Font is a reference type, so copies of a FontAtr share one Font object; disposing it
        ''' through one copy affects them all.
        ''' </summary>
        Public Font As Font
        Public Color As Color
    End Structure

    ''' <summary>リカラーの属性</summary>
    Friend Structure ReColor
        ''' <summary>
        ''' Like every field of a structure, these flags are False in a default ReColor until set.
        ''' </summary>
        Public Used As Boolean
        Public 画像付 As Boolean
        Public 対象外 As Boolean
        '''<summary>次の色相環</summary>
        Public NextHur As Single
        '''<summary>色相の加差</summary>
        Public AddHur As Single
        '''<summary>輝度</summary>
        Public Bright As Single
    End Structure

    ''' <summary>管理用構造体</summary>
    Friend Structure Transparent
        Public Used As Boolean
        Public Memo As Double
        ''' <summary>
        ''' Memo and Form are separate values, both zero in a default Transparent.
        ''' </summary>
        Public Form As Double
    End Structure

    ''' <summary>Tsmiイメージプロパティ</summary>
    Friend Structure TsmiIcon
        ''' <summary>
        ''' Each field is an Image reference, so copying a TsmiIcon copies the references, not the
        ''' images. Disposing an image through one copy affects every copy.
        ''' </summary>
        Public 新規 As Image
        Public 編集 As Image
        Public 削除 As Image
        Public 複製 As Image
        Public CCLR As Image
        Public PCLR As Image
        Public Copy As Image
        Public Cop1 As Image
        Public Font As Image
        Public 情報 As Image
        Public 整列 As Image
        Public 前へ As Image
        Public 次へ As Image
        Public Tray As Image
        Public 幅員 As Image
        Public 上限 As Image
        Public 下限 As Image
        Public 下整列 As Image
        Public 右整列 As Image
        Public 再配色 As Image
        Public 水平線 As Image
        Public 垂直線 As Image
        Public NFOL As Image
        Public KFOL As Image
        Public NoIcon As Image
        Public NoFile As Image
        Public EXE As Image
        Public WOL As Image
        Public URL As Image
        Public FILE As Image
        Public 背景色 As Image
        Public UPD As Image

    End Structure

    ''' <summary>動作設定</summary>
    Friend Structure MemoSetting
        ''' <summary>常面設定</summary>
        Friend Plane As Integer
        ''' <summary>付箋最大数</summary>
        Friend Max As Integer
        ''' <summary>画面のdpi</summary>
        Friend Dpi As Integer
        ''' <summary>表示メモ幅下限、上限</summary>
        Friend DpiWdA As Integer
        ''' <summary>非表示メモ幅下限、上限</summary>
        Friend DpiWdF As Integer
        ''' <summary>表示メモ幅下限</summary>
        Friend WdMinA As Integer
        ''' <summary>非表示メモ幅下限、上限</summary>
        Friend WdMinF As Integer
        Friend StartY As Integer
        Friend EndY As Integer
        ''' <summary>標準フォント</summary>
        Friend Font As Font
        ''' <summary>標準フォント色</summary>
        Friend FontColor As Color
        ''' <summary>最後に使った色</summary>
        Friend LastColor As Color
        ''' <summary>枠の横幅オフセット</summary>
        Friend Offset As Integer
        ''' <summary>付箋データが入っているフォルダのパス</summary>
        Friend DirPath As String
        ''' <summary>設定データが入っているフォルダのパス</summary>
        Friend DirPathCfg As String
        ''' <summary>最終更新時間</summary>
        Friend UpdateTime As Date
        ''' <summary>リンク文字数</summary>
        Friend URILen As Integer
        Friend MarginT As Integer
        Friend MarginB As Integer

    End Structure
#End Region
End Namespace
