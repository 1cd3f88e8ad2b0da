Option Strict Off
Option Explicit On

''' <summary>
''' ファンクションキー番号とメッセージの定数
''' </summary>
Module modMT0322Const
    'ファンクションキー（CntFP の cntFkey_Down で上がるキー番号、F13～F24 は Shift+F1～F12）
    Public Const PF1 As Integer = 1         '終了
    Public Const PF3 As Integer = 3         '中止
    Public Const PF5 As Integer = 5
    Public Const PF6 As Integer = 6         '新規
    Public Const PF7 As Integer = 7         '変更
    Public Const PF8 As Integer = 8         '削除
    Public Const PF9 As Integer = 9         '印刷
    Public Const PF11 As Integer = 11       '検索
    Public Const PF12 As Integer = 12       '実行
    Public Const PF13 As Integer = 13       '担当者
    Public Const PF15 As Integer = 15       '印刷クリア
    Public Const PF17 As Integer = 17       '設定
    Public Const PF24 As Integer = 24

    'メッセージ（fncCell_JAN の戻り値としても比較される）
    Public gstrMsg商品未登録 As String = "この商品は登録されていません。"
    Public gstrMsg仕入先不一致 As String = "仕入先が異なる商品です。" & vbCrLf & "このまま入力しますか？"
    Public gstrMsg部門未登録 As String = "部門が登録されていません。"
    Public gstrMsg税区分不正 As String = "商品の税区分が不正です。"
End Module
