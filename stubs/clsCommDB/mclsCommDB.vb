' Stand-in for the maker's common DB library clsCommDB (settings, connection, sequences, log).
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.clsCommDB
    Public Class mclsCommDB
        Public Structure XmlIniData                       ' (invented) type of Xml初期設定
            Public Xml会社 As String
            Public Xml店舗 As String
            Public Xml名称 As String
            Public Xml端末 As String
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As String
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As String
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As String
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As String
            Public Xml担当Level As String
            Public XmlメンテMode As String
            Public Xml実行チェック As String
            Public XmlSuperPassWord As String
            Public XmlPrintNo As String
            Public Xml検索 As String
            Public Xml処理店舗 As String
            Public Xml週開始曜日 As String
            Public Xmlプリンター As String
            Public Xml合計検証 As String
            Public Xml複数実行 As String
            Public Xml履歴実行 As String
            Public XmlMATE As String
            Public Xml発仕分配 As String
            Public Xml伝票変更Pass As String
            Public Xml伝票削除Pass As String
            Public Xml下代表示 As String
        End Structure

        Public mstrPATH As String
        Public mstrPGMID As String
        Public Xml初期設定 As XmlIniData                  ' must be a field (members are assigned through it)
        Public mcnnMate As OracleConnection
        Public mcmdMate As OracleCommand
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mintLabelSEQ_999 As Integer
        Public mintSirtzSEQ_999 As Integer
        Public gintSYS_TYPE As Integer

        Public Function pfc共通開始() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function pfcDBOpen() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function pfcGetSysdate() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function pfcGetLabelSEQ_999() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function pfcGetSirtzSEQ_999() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, Optional ByVal objErr As Object = Nothing)
        End Sub
        Public Sub psbログ出力ERR_LOG(ByVal strName As String, ByVal strSQL As String)
        End Sub
        Public Sub psb共通終了()
        End Sub
    End Class
End Namespace
