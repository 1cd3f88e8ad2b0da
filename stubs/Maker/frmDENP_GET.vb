' Stand-in for the maker's slip look-up dialog frmDENP_GET.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.frmDENP_GET
    Public Class mFrmDENP_GET
        Inherits Form
        Public mcnnMate As OracleConnection
        Public gobjCommDB As Global.clsCommDB.mclsCommDB
        Public gintInMode As Integer
        Public gintInDenpNo As Integer
        Public gintInIKaisya As Integer
        Public gintIn区分 As Integer
        Public gintIn処理日付 As Integer
        Public gintIn伝票日付 As Integer
        Public gintIn店舗 As Integer
        Public glngIn担当者 As Long
        Public gintIn伝票番号 As Integer
        Public gintIn仕入先 As Integer
        Public gblnOutFlag As Boolean
        Public gintOut区分 As Integer
        Public gintOut店舗 As Integer
        Public gintOut仕入先 As Integer
        Public gintOut伝票番号 As Integer
        Public gintOut処理日付 As Integer
        Public gintOut伝票日付 As Integer
        Public gintOut連番 As Integer
    End Class
End Namespace
