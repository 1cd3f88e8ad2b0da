' Stand-in for the maker's common DB library clsCommDB (settings, connection, sequences, log).
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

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
        Public mcnnMate As New OracleConnection           ' closed until pfcDBOpen
        Public mcmdMate As OracleCommand
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mintLabelSEQ_999 As Integer
        Public mintSirtzSEQ_999 As Integer
        Public gintSYS_TYPE As Integer = 0                ' 0: no terminal-server mode

        ' 共通設定ファイル（XmlIniData をそのまま XML にしたもの）
        Private Function fnc設定ファイル() As String
            Return Path.Combine(mstrPATH, "INI", "共通設定.xml")
        End Function

        '共通開始：共通設定を読む
        Public Function pfc共通開始() As Boolean
            Try
                Using stm As New FileStream(fnc設定ファイル(), FileMode.Open, FileAccess.Read)
                    Xml初期設定 = CType(New XmlSerializer(GetType(XmlIniData)).Deserialize(stm), XmlIniData)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        '共通終了：共通設定を書き戻す
        Public Sub psb共通終了()
            If mstrPATH Is Nothing Then Exit Sub
            Try
                Using stm As New FileStream(fnc設定ファイル(), FileMode.Create, FileAccess.Write)
                    Call New XmlSerializer(GetType(XmlIniData)).Serialize(stm, Xml初期設定)
                End Using
            Catch ex As Exception
                psbログ出力ERR(mstrPGMID, ex.Message)
            End Try
        End Sub

        'DB接続：Xmlオラクル の "Data Source=<file>"、ファイルが無ければスキーマと初期データで作る
        Public Function pfcDBOpen() As Boolean
            Dim strFile As String = Regex.Match(Xml初期設定.Xmlオラクル & "", "Data Source\s*=\s*([^;]+)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            Dim blnNew As Boolean = Not File.Exists(strFile)
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                mcmdMate = New OracleCommand("", mcnnMate)
                If blnNew Then
                    Dim trn As OracleTransaction = mcnnMate.BeginTransaction()
                    psbSQLファイル実行(Path.Combine(mstrPATH, mstrPGMID & ".sql"))
                    psbSQLファイル実行(Path.Combine(mstrPATH, "seed.sql"))
                    trn.Commit()
                End If
                Return True
            Catch ex As Exception
                psbログ出力ERR(mstrPGMID, ex.Message)
                mcnnMate.Close()
                If blnNew AndAlso File.Exists(strFile) Then File.Delete(strFile)
                Return False
            End Try
        End Function

        ' SQL ファイルを ';' ごとに実行（"--" で始まる行は注釈）
        Private Sub psbSQLファイル実行(ByVal strFile As String)
            Dim strText As String = String.Join(vbLf, File.ReadAllLines(strFile).Where(Function(s) Not s.TrimStart().StartsWith("--")))
            For Each strSQL As String In strText.Split(";"c)
                If strSQL.Trim() = "" Then Continue For
                mcmdMate.CommandText = strSQL.Trim()
                mcmdMate.ExecuteNonQuery()
            Next
        End Sub

        '稼働日・時刻（DBの時計）
        Public Function pfcGetSysdate() As Boolean
            Try
                Dim rdr As OracleDataReader = New OracleCommand("SELECT TO_CHAR(SYSDATE, 'YYYYMMDD'), TO_CHAR(SYSDATE, 'HH24MISS') FROM DUAL", mcnnMate).ExecuteReader()
                rdr.Read()
                mintSYSDATE = CInt(rdr(0))
                mintSYSDATE_Time = CInt(rdr(1))
                Return True
            Catch ex As Exception
                psbログ出力ERR(mstrPGMID, ex.Message)
                Return False
            End Try
        End Function

        Public Function pfcGetLabelSEQ_999() As Boolean
            Return fncNextVal("LABELSEQ_999", mintLabelSEQ_999)
        End Function
        Public Function pfcGetSirtzSEQ_999() As Boolean
            Return fncNextVal("SIRTZSEQ_999", mintSirtzSEQ_999)
        End Function
        Private Function fncNextVal(ByVal strSEQ As String, ByRef intValue As Integer) As Boolean
            Dim strSQL As String = "SELECT " & strSEQ & ".NEXTVAL FROM DUAL"
            Try
                intValue = CInt(New OracleCommand(strSQL, mcnnMate).ExecuteScalar())
                Return True
            Catch ex As Exception
                psbログ出力ERR(mstrPGMID, strSQL)
                Return False
            End Try
        End Function

        'エラーログ：XmlLOG_PATH（相対ならプログラムの場所から）の ERR.log に追記
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, Optional ByVal objErr As Object = Nothing)
            Try
                Dim strDir As String = Path.Combine(If(mstrPATH, ""), If(Xml初期設定.XmlLOG_PATH, ""))
                Directory.CreateDirectory(strDir)
                File.AppendAllText(Path.Combine(strDir, "ERR.log"), Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & strPGMID & vbTab & strSQL & vbTab & If(objErr, "").ToString() & vbCrLf)
            Catch ex As Exception
            End Try
        End Sub
        Public Sub psbログ出力ERR_LOG(ByVal strName As String, ByVal strSQL As String)
            psbログ出力ERR(strName, strSQL)
        End Sub
    End Class
End Namespace
