' 
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Module modGapsUnplaced
    Public Const PF1 As Integer = 1
    Public Const PF3 As Integer = 3
    Public Const PF5 As Integer = 5
    Public Const PF6 As Integer = 6
    Public Const PF7 As Integer = 7
    Public Const PF8 As Integer = 8
    Public Const PF9 As Integer = 9
    Public Const PF11 As Integer = 11
    Public Const PF12 As Integer = 12
    Public Const PF13 As Integer = 13
    Public Const PF15 As Integer = 15
    Public Const PF17 As Integer = 17
    Public Const PF24 As Integer = 24
    Public gstrMsg商品未登録 As String
    Public gstrMsg仕入先不一致 As String
    Public gstrMsg部門未登録 As String
    Public gstrMsg税区分不正 As String
    Public Function fncCheckPrinter(ByVal strPrinterName As String) As String
        Throw New NotImplementedException()
    End Function
End Module

