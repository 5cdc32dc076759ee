' Holds the state and system hooks for a Windows Forms window that manages memo boxes: per-box
' attributes and their button entry points, menu items, zoom steps, colour tables, registry key
' paths and search flags are all fields that the form's methods read and update. Two user32
' functions are declared for sending window messages and polling key state. The constructor only
' builds the controls, so anything else must be set up after it returns.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Jalviria
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    '定数設定
    Private BOX_MAX As Integer '2~128 初期・最小16
    Private BOXAMAX As Integer '2~127 初期16

    'メインウィンドウ定義　Long整形ウィンドウもここ
    Private xReadOnly As Boolean   '読み取り専用防止
    Private xTarget As FileAtr     'メモファイル名、パス、表示フラグ
    ''' <summary>
    ''' Declaring with upper bound 0 gives one element at index 0, and xBoxNum indexes from 0.
    ''' Growing this array means redimensioning BOX and MIBOX to match.
    ''' </summary>
    Private xBox(0) As BoxAtr    '1ファイル、1付箋
    Private xBoxNum As Integer  '0オリジン
    Private xBoxIni As BoxAtr    '設定保持用テンプレート
    Private BOX(0) As Button     '付箋への入り口、BOXの入れ物
    Private MIBOX(0) As ToolStripMenuItem  'メインウィンドウメニュー
    ''' <summary>
    ''' Declared without a size, so this stays Nothing until it is assigned, and reading Length
    ''' before that throws.
    ''' </summary>
    Private MIRun() As ToolStripMenuItem  'メニューのランファイル格納
    Private MIDir() As ToolStripMenuItem  'メニューのフォルダファイル格納
    Private xRun() As String  '設定ドロップダウンのRunまたはDir格納
    Private xScale As Single  'テキストボックスのズームファクター
    ''' <summary>
    ''' Sixteen entries, so valid indices run from 0 to 15.
    ''' </summary>
    Private xBGColor() As Integer = {&HF0FFFF, &HF0FFF4, &HF8FFF0, &HFFFCF0, &HFFF0F0, &HFFF0FC, &HF8F0FF, &HF0F4FF, &HF8FCFF, &HF8FFFC, &HFAFFF8, &HFEFFF8, &HFFFAF8, &HFFF8FA, &HFEF8FF, &HFAF8FF} '16色
    ''' <summary>
    ''' Each path starts with its hive name, which is the form Microsoft.Win32.Registry.GetValue and
    ''' SetValue accept.
    ''' </summary>
    Private ReadOnly xRegAutoRun As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run" 'レジストリの起動アイテムキー
    Private ReadOnly xRegTaskBar As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Themes\Personalize" 'レジストリのタスクバー透過
    ''' <summary>
    ''' Keys under HKEY_LOCAL_MACHINE normally need administrator rights to write.
    ''' </summary>
    Private ReadOnly xRegUseOLED As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Advanced" 'アクセントカラーをタスクバーへ
    Private ReadOnly xRegForce As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\Dwm" 'アクセントカラー強制オン
    Private ReadOnly xCode As String = "Factory_Code = 192324"
    Private xReselecting As Boolean = False 'メモ変更中、変更前確定処理除外
    Private xInSearch As Boolean = False 'マスターファイル検索中、テキスト移動後に検索実行を避ける
    Private xFullPathTitle As Boolean = False 'フルパス表示　False:ファイル名表示
    Private xEditor As String = ""      '実行するエディタファイル保持　起動ファイルと比較判定用
    Private xResult As Boolean  '検索リストボックス　偽:デフォルト　真:検索完了後
    Private xAtrEditable As Boolean   '置換逆処理禁止用　False:属性問わず検索　True:選択先のみ
    Private xDPIChange As Boolean = False  '誤ドラッグトリガー！メイン移動で検索ボックスのカーソル移動で移動トリガを回避
    Private xNFIClick As Boolean = False 'メインアイコンクリックでのフォーカスセット処理からの呼び出しか判別
    Private xPos As Integer   '表示・非表示時のウィンドウ位置保持
    Private xTBreg As Integer   'タスクバーバックドロップ状態保持
    Private xTime As DateTime   'イベントタイマー作動時刻保持
    Private xLDWait As Integer = 0 ' イベントタイマー誤動作補正
    Private xHtmlSearch As Boolean = False 'html検索中
    Private xSearched As Boolean = False 'html検索終了後のタイトルバークリック時処理フラグ(置換誤動作防止用)
    Private xSelectDir As String 'メインフォルダ　初期設定ファイル再ロード時のためD&D同様変数に
    Private xEditFile As WatchAtr 'ファイル更新検知対象保持変数
    Private xHideSleep As Boolean '隠蔽時スリープ阻害抑制オンならTrue
    ''' <summary>
    ''' Shared, so one value is seen by every instance of the form.
    ''' </summary>
    Friend Shared xOSver As Integer '0:Windows10 1:Windows11
    Private Const TABMIN As Integer = 1
    Private Const TABMAX As Integer = 128
    ''' <summary>
    ''' The byte count depends on the chosen encoding. On .NET Core and later, code page 932 exists
    ''' only after CodePagesEncodingProvider is registered; otherwise GetEncoding throws.
    ''' </summary>
    Private ReadOnly xIV As Byte() = Encoding.GetEncoding(932).GetBytes("ｼｬﾐ子が悪いんだﾖ") ' ※秘匿性を考慮しこの文字コードにする！
    ''' <summary>
    ''' UTF-8 gives a different byte sequence from code page 932, so the two arrays are not
    ''' interchangeable.
    ''' </summary>
    Private ReadOnly xSalt As Byte() = Encoding.UTF8.GetBytes("シャミ子は悪くないよ")
    ''' <summary>
    ''' Ascending percentages with 21 entries, so index 10 is 100 and steps run from index 0 (20) to
    ''' index 20 (500).
    ''' </summary>
    Private ReadOnly xZoom() As Integer = {20, 25, 30, 35, 40, 50, 60, 70, 80, 90, 100, 110, 120, 135, 150, 175, 200, 250, 300, 400, 500}
    'ファイル探索用フィールド
    Private xAS_x0, xAS_x1, xAS_n As Integer, xAS_r As Random, xAS_eo, xAS_bo, xAS_ue, xAS_be As Boolean, xAS_tt As Integer


#Region "コントロール"
    Private components As IContainer
    ''' <summary>
    ''' WithEvents lets Handles clauses attach handlers to these items.
    ''' </summary>
    Friend WithEvents URL1 As ToolStripMenuItem
    Friend WithEvents URL2 As ToolStripMenuItem
    Friend WithEvents URL3 As ToolStripMenuItem
    Friend WithEvents 上限MI As ToolStripMenuItem
    Friend WithEvents 上限0 As ToolStripMenuItem
    Friend WithEvents 上限1 As ToolStripMenuItem
    Friend WithEvents 上限2 As ToolStripMenuItem
    Friend WithEvents 上限3 As ToolStripMenuItem
    Friend WithEvents 下限MI As ToolStripMenuItem
    Friend WithEvents 下限0 As ToolStripMenuItem
    Friend WithEvents 下限1 As ToolStripMenuItem
    Friend WithEvents 下限2 As ToolStripMenuItem
    Friend WithEvents 下限3 As ToolStripMenuItem
    Friend WithEvents WinD_MI As ToolStripMenuItem
    Friend WithEvents TAB幅MI As ToolStripMenuItem
    Friend WithEvents TAB2 As ToolStripMenuItem
    Friend WithEvents TAB4 As ToolStripMenuItem
    Friend WithEvents TAB6 As ToolStripMenuItem
    Friend WithEvents TAB8 As ToolStripMenuItem
    Friend WithEvents BorderA2 As ToolStripSeparator
    Friend WithEvents Html検索MI As ToolStripMenuItem
    Friend WithEvents フォルダMI As ToolStripMenuItem
    Friend WithEvents Borde31 As ToolStripSeparator
    Friend WithEvents 拡張子MI As ToolStripMenuItem
#End Region

    ''' <summary>
    ''' The Integer array is marshalled as a pointer to its first element, so the array must hold as
    ''' many values as the message expects.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As Integer, lParam As Integer()) As IntPtr
    End Function

    ''' <summary>
    ''' The API marks a key as currently down by setting the high-order bit of its 16-bit result.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetAsyncKeyState", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function GetAsyncKeyState(vKey As Integer) As Integer
    End Function

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents fields stay Nothing until it
    ''' creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
