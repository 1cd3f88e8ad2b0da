' Stand-in for the maker's common helper library cls共通.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.cls共通
    Public Class mFrmPassWord
        Inherits Form
        Public mintPassWord As Integer
    End Class
    Public Class mclsTAX
    End Class
    Public Class mClsＪＡＮ管理
        Public mlngInJAN As Long
        Public mlngOutJAN As Long
        Public Function fncＪＡＮ_Chk_Add() As Boolean
            Throw New NotImplementedException()
        End Function
    End Class
    Public Class mcls4Out5in
    End Class
End Namespace
