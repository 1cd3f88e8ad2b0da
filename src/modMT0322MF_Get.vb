Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.OracleClient

''' <summary>
''' マスターINDEXテーブル（店舗・仕入先・担当者・部門・メーカー・その他名）の取得と名称参照
''' 各テーブルは列 CD（コード）と NM（名称）をコード順に持つ
''' </summary>
Module modMT0322MF_Get
    ''' <summary>
    ''' Each table stays Nothing until its subMF_Index_Get_* call. fncGetNM_MyTable accepts Nothing
    ''' and then answers "未登録".
    ''' </summary>
    Public gdtbTENPO As DataTable           '店舗
    Public gdtbSIIRE As DataTable           '仕入先
    Public gdtbTANTO As DataTable           '担当者
    Public gdtbBUMON As DataTable           '部門
    Public gdtbMAKER As DataTable           'メーカー
    Public gdtbColor As DataTable           'カラー(その他名 8)
    Public gdtbSIZE As DataTable            'サイズ(その他名 6)
    Public gdtb季節 As DataTable            '季節(その他名 3)
    Public gdtbCM As DataTable              'コメント(その他名 98)

    Public Sub subMF_Index_Get_Tenpo(ByVal cbo As ComboBox)
        ' Passing 0 as intMain means no :MAIN parameter is bound, and these fixed-table queries do
        ' not use one.
        gdtbTENPO = fncMF_Index_Get("SELECT CD, NM FROM TENPO WHERE KAISYA = :KAISYA ORDER BY CD", 0, cbo)
    End Sub

    Public Sub subMF_Index_Get_Siire(ByVal cbo As ComboBox)
        gdtbSIIRE = fncMF_Index_Get("SELECT CD, NM FROM SIIRE WHERE KAISYA = :KAISYA ORDER BY CD", 0, cbo)
    End Sub

    Public Sub subMF_Index_Get_Tanto(ByVal cbo As ComboBox)
        gdtbTANTO = fncMF_Index_Get("SELECT CD, NM FROM TANTO WHERE KAISYA = :KAISYA ORDER BY CD", 0, cbo)
    End Sub

    Public Sub subMF_Index_Get_Bumon(ByVal cbo As ComboBox)
        gdtbBUMON = fncMF_Index_Get("SELECT CD, NM FROM BUMON WHERE KAISYA = :KAISYA ORDER BY CD", 0, cbo)
    End Sub

    Public Sub subMF_Index_Get_Maker(ByVal cbo As ComboBox)
        gdtbMAKER = fncMF_Index_Get("SELECT CD, NM FROM MAKER WHERE KAISYA = :KAISYA ORDER BY CD", 0, cbo)
    End Sub

    ''' <summary>その他名（SNAME）の主キー intMain の名称一覧（CD = SUB）</summary>
    Public Sub subMF_Index_Get_その他名(ByRef dtb As DataTable, ByVal intMain As Integer, ByVal cbo As ComboBox)
        ' SUB is aliased to CD so fncMF_Index_Get reads every table the same way. With intMain 0,
        ' :MAIN would be left unbound.
        dtb = fncMF_Index_Get("SELECT SUB AS CD, NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN ORDER BY SUB", intMain, cbo)
    End Sub

    ''' <summary>
    ''' SQL の結果を CD・NM のテーブルにし、コンボがあれば同じ行順で "   7 : 名称" の形で入れる
    ''' （SelectionChangeCommitted はコンボの Index をテーブルの行番号として使う）
    ''' </summary>
    Private Function fncMF_Index_Get(ByVal strSQL As String, ByVal intMain As Integer, ByVal cbo As ComboBox) As DataTable
        Dim dtb As New DataTable
        Dim selMyCommand As New OracleCommand
        Dim selMyDataReader As OracleDataReader = Nothing

        ' CD is typed Long and filled through CLng, so a non-numeric code raises inside the Try
        ' and ends the read at that row.
        dtb.Columns.Add("CD", GetType(Long))
        dtb.Columns.Add("NM", GetType(String))
        Try
            With selMyCommand
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
                .Parameters.AddWithValue("KAISYA", gintIni会社)
                If intMain <> 0 Then .Parameters.AddWithValue("MAIN", intMain)
                selMyDataReader = .ExecuteReader()
            End With
            Do While selMyDataReader.Read
                dtb.Rows.Add(CLng(selMyDataReader("CD")), selMyDataReader("NM").ToString.TrimEnd)
            Loop
        Catch ex As Exception
            ' On any error the SQL is logged and the rows read so far are returned. Callers get a
            ' partial or empty table, never an exception.
            Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
        Finally
            ' Closed in Finally whether reading failed or not. If ExecuteReader itself threw, the
            ' reader is still Nothing and is skipped.
            If selMyDataReader IsNot Nothing Then selMyDataReader.Close()
        End Try

        ' The combo is rebuilt from the same table even after an error, so item i always matches
        ' table row i.
        If cbo IsNot Nothing Then
            cbo.Items.Clear()
            For Each drw As DataRow In dtb.Rows
                ' PadLeft(4) right-aligns short codes: CD 7 with NM "A" gives "   7 : A". A code
                ' of five or more digits is not cut.
                cbo.Items.Add(drw("CD").ToString.PadLeft(4) & " : " & drw("NM").ToString)
            Next
        End If
        Return dtb
    End Function

    ''' <summary>テーブル（CD・NM）からコードの名称を返す。無い時は "未登録"</summary>
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal objCD As Object) As String
        ' The code goes through fncCheck_CLng, so "1,234" matches CD 1234 and a blank or
        ' non-numeric code looks up CD 0.
        Dim lngCD As Long = fncCheck_CLng(Convert.ToString(objCD))
        If dtb IsNot Nothing Then
            For Each drw As DataRow In dtb.Rows
                ' The first matching row wins; the scan is linear over the table.
                If CLng(drw("CD")) = lngCD Then Return drw("NM").ToString
            Next
        End If
        Return "未登録"
    End Function
End Module
