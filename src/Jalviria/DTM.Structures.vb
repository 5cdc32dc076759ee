' Groups the settings kept for files, boxes and directory watchers as value types nested in the
' DTM form. Because they are structures, a copy assigned to a variable or read from a list is
' independent, so edits must be stored back.
Option Strict On
Imports Microsoft.Win32
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing

Namespace Jalviria
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    Structure FileAtr
        Dim File As String      'ファイル名  
        Dim Crypt As Boolean    '暗号化
        Dim i As Integer
        Dim Path As String
        Dim Name As String
        Dim Extension As String
        Dim ExtLow As String
    End Structure

    Structure BoxAtr
        Dim Name As String      ' 名前  
        Dim Path As String      ' パス
        Dim TopDir As String    ' Rootの名前
        Dim Sort As Integer     ' 開始位置
        Dim Crypt As Boolean    ' 暗号票
        Dim Key As String       ' フォント情報
        Dim UseFont As Boolean  ' 個別指定するか
        '------------------------------------------------------------
        Dim Font As Font      ' 個別指定フォント
        Dim Color As Color    ' 個別指定color
        Dim BgColor As Color  ' 個別指定bgcolor
        Dim Tab As Integer      ' TAB幅
        Dim SetFont As Boolean  ' フォント情報が変わった?
        Dim LastFin As String
        Dim LastPos As Integer

        Dim OnColor As Color
    End Structure

    Structure WatchAtr
        Dim Watcher As FileSystemWatcher ' ディレクトリ監視
        Dim TargetFile As String
        ''' <summary>
        ''' Holds Date.MinValue in a new value until set.
        ''' </summary>
        Dim LastCall As Date             ' 最後に呼び出しベースになった日時
        Dim count As Integer             ' 連続して反応した数
    End Structure


End Class

End Namespace
