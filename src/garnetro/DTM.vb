' Declares the state of a Windows Forms form: instance and shared fields, a few constants, and
' Declare statements that bind Win32 functions from shell32.dll and user32.dll. Option Strict Off
' permits implicit narrowing conversions and late binding in this partial class, so Integer,
' UInteger and IntPtr values can be assigned to one another without explicit casts.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System



Imports System.Security.Cryptography

Imports System.Threading


Namespace garnetro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    Private xSortMax As Integer
    Private xStopAlign As Boolean
    Private xClipboard As String
    Private xReColor As ReColor
    Private xFont As FontAtr
    Private xIcon As TsmiIcon
    Private xLangEN As Integer
    Friend xDummy As Boolean
    Friend xMemo As MemoSetting
    Friend xReadBusy As Boolean
    Friend xColor As MemoColor
    Friend xWheelBusy As Boolean
    Friend xLastWheel As DateTime
    Friend xCheckboxSize As Size
    Friend xDoubleClickTime As UInteger
    Friend xTransparency As Transparent

    Const GAPSPC As Integer = 8

    Private BOX_MAX As Integer
    Private BOXAMAX As Integer

    Private xReadOnly As Boolean

    Private xTarget As FileAtr
    Private xBoxNum As Integer
    Private xBoxIni As BoxAtr
    Private MIRun() As ToolStripMenuItem
    Private MIDir() As ToolStripMenuItem
    Private MIMemo() As ToolStripMenuItem
    Private xRun() As String
    Private xScale As Single
    Private xRegAutoRun As String
    Private xRegTaskBar As String
    Private xRegUseOLED As String
    Private xRegForce As String
    Private xRegIE As String
    Private xRegGPU As String

    Private xResult As Boolean
    Private xAtrEditable As Boolean

    Private xPos As Integer

    Private xTBreg As Integer
    Private xTime As DateTime

    Private xRewText As String
    Private xRewUndo As String


    Private xSelectDir As String
    Private xWatchDir As WatchAtr
    Private xWatchFLB As WatchAtr
    Private xHideSleep As Boolean

    Private xFindNext As Boolean
    Private xLeaveFNTime As Date

    Private xHtmlHead As String

    Private xMyDoc As String
    Private xOSver As Integer

    ''' <summary>
    ''' Shared fields keep one copy per process that every DTM instance reads and writes, unlike the
    ''' instance fields above.
    ''' </summary>
    Friend Shared xMyPath As String
    Friend Shared xTWav As Boolean

    '-------------------------------------------------------------------

    Friend xInt1, xInt2 As Integer
    ''' <summary>
    ''' One As clause covers every name in the list, so both names are Boolean.
    ''' </summary>
    Friend xCheck1, xNavigate As Boolean

    '-------------------------------------------------------------------

    Const TABMIN As Integer = 1

    '-------------------------------------------------------------------

    Private xAS_x0, xAS_x1, xAS_n As Integer
    Private xAS_r As Random

    ''' <summary>
    ''' All four names are Boolean, because the single As clause applies to the whole list.
    ''' </summary>
    Private xAS_eo, xAS_ue, xAS_eo0, xAS_ue0 As Boolean

    Private xAS_tt As Integer

    '-------------------------------------------------------------------
    Const MOUSEEVENTF_MOVED As Integer = &H1
    ''' <summary>
    ''' With SendInput, these flags describe a mouse move. With ABSOLUTE set, dx and dy are
    ''' normalized screen coordinates from 0 to 65535 rather than pixel offsets, so pixel x on a
    ''' 1920-wide screen maps to about x * 65536 / 1920.
    ''' </summary>
    Const MOUSEEVENTF_ABSOLUTE As Integer = &H8000

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '-------------------------------------------------------------------

    Public Declare Auto Function ExtractIconS Lib "shell32.dll" Alias "ExtractIconEx" (ByVal lpszExeFileName As String, ByVal nIconIndex As Integer, ByVal phiconLarge As IntPtr, ByVal phiconSmall() As IntPtr, ByVal nIcons As UInteger) As UInteger
    ''' <summary>
    ''' ExtractIconS writes handles into phiconSmall that the caller owns and must release with
    ''' DestroyIcon. Because phiconLarge is a plain IntPtr, passing IntPtr.Zero skips large icons.
    ''' </summary>
    Public Declare Auto Function DestroyIcon Lib "user32.dll" Alias "DestroyIcon" (ByVal hIcon As IntPtr) As Boolean
    Public Declare Auto Function SetWindowPos Lib "user32.dll" Alias "SetWindowPos" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As Boolean
    ''' <summary>
    ''' lParam is a ByVal Integer array, which the marshaler passes as a pointer to its first
    ''' element.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam() As Integer) As IntPtr
    ''' <summary>
    ''' Test bit &amp;H8000 of the result to see whether the key is down at the moment of the call.
    ''' </summary>
    Public Declare Auto Function GetAsyncKeyState Lib "user32.dll" Alias "GetAsyncKeyState" (ByVal vKey As Integer) As Integer
    ''' <summary>
    ''' pInputs is ByRef to a single SEND_INPUT, so cInputs should be 1 and cbSize the marshaled
    ''' size of that structure.
    ''' </summary>
    Public Declare Auto Function SendInput Lib "user32.dll" Alias "SendInput" (ByVal cInputs As Integer, ByRef pInputs As SEND_INPUT, ByVal cbSize As Integer) As Integer

End Class
End Namespace
