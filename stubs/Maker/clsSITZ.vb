' Stand-in for the maker's purchase-slip class clsSITZ.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.clsSITZ
    Public Class ClsSITZ
        Public Structure Data_Key
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDDATE As Integer
            Public intDENP As Integer
            Public intSEQ As Integer
            Public intCYOUAI As Integer
        End Structure
        Public Structure Data_M
            Public intLine As Integer
            Public intGYO As Integer
            Public intBGYO As Integer
            Public intMKUBN As Integer
            Public lngTANTO As Long
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public intTOKUBAI As Integer
            Public intHAHOU As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public intSIRTAX As Integer
            Public intPBAISU As Integer
            Public decKOSU As Decimal
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decDKINN As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public decUKINN As Decimal
            Public decDKEI As Decimal
            Public decDKEIS As Decimal
            Public decDKEIN As Decimal
            Public decUKEI As Decimal
            Public decUKEIS As Decimal
            Public decUKEIN As Decimal
            Public decKKEI As Decimal
            Public decKKEIS As Decimal
            Public decKKEIN As Decimal
            Public decPKEIN As Decimal
            Public decTEIKA As Decimal
            Public decTAGTEIKA As Decimal
            Public decTAGKOSU As Decimal
            Public intZKOSIN As Integer
            Public intGENKA As Integer
            Public intPRES As Integer
            Public strNAME As String
            Public strHINBAN As String
            Public intCOLONO As Integer
            Public intSIZENO As Integer
            Public strCOLONAME As String
            Public strSIZENAME As String
            Public intSIZEPAT As Integer
            Public intKISETU As Integer
            Public strHINKUBNNM As String
            Public strKISETUNM As String
            Public strBUMONNM As String
            Public intNDATE As Integer
            Public intNDATE1 As Integer
            Public intHSDate As Integer
            Public intHDenp As Integer
            Public intHGyo As Integer
            Public intMGyo As Integer
            Public intHTenpo As Integer
            Public intHSiire As Integer
            Public intHSIDate As Integer
            Public intHSIKosu As Integer
            Public intHSIDenp As Integer
            Public intHSIENDDate As Integer
            Public intSIENDDATE As Integer
            Public intLABELNO As Integer
            Public intCM1 As Integer
            Public intCM2 As Integer
            Public intchkDelete As Integer
            Public intERR As Integer
            Public intJAN_Flag As Integer
            Public intTAG_Flag As Integer
            Public intALL_DKIN_Chg As Integer
            Public intHINBAN_Flag As Integer
            Public intKIKAKCD1 As Integer
            Public intKIKAKCD2 As Integer
            Public intKIKAKCD3 As Integer
            Public intKIKAKCD4 As Integer
            Public intKIKAKCD5 As Integer
            Public intKIKAKCD6 As Integer
            Public intHINKUBN1 As Integer
            Public intHINKUBN2 As Integer
            Public lngJan_Old As Long
            Public decZKOSU_Old As Decimal
            Public decZDKEI_Old As Decimal
            Public decZUKEI_Old As Decimal
        End Structure
        Public Structure Data_T
            Public intGYO As Integer
            Public lngTANTO As Long
            Public decTKOSU As Decimal
            Public decTDKEI As Decimal
            Public decTDKEIS As Decimal
            Public decTDKEIN As Decimal
            Public decTUKEI As Decimal
            Public decTUKEIS As Decimal
            Public decTUKEIN As Decimal
            Public decTKKEI As Decimal
            Public decTKKEIS As Decimal
            Public decTKKEIN As Decimal
            Public decTPKEIN As Decimal
            Public decSZEI_TAISYO_D As Decimal
            Public decSZEI_TAISYO_U As Decimal
            Public decSZEI_TAISYO_K As Decimal
            Public decUZEI_TAISYO_D As Decimal
            Public decUZEI_TAISYO_U As Decimal
            Public decHZEI_TAISYO_D As Decimal
            Public decHZEI_TAISYO_U As Decimal
            Public decNEBIKI As Decimal
            Public decSORYO As Decimal
            Public decTAXKIN As Decimal
            Public decTAXKKIN As Decimal
            Public intITAK As Integer
            Public decSKEI As Decimal
            Public lngTEGATA As Long
            Public intTEDATE As Integer
            Public decTESURYO As Decimal
            Public lngZAN As Long
            Public strMEMO As String
            Public intDENPR As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mstrPGMID As String
        Public mintTNMTNO As Integer
        Public mlngTANTO As Long
        Public mintM_udt_Max As Integer
        Public mintMB_udt_Max As Integer
        Public mintM_Raed_Max As Integer
        Public mudtKey As Data_Key                         ' must be a field (members are assigned through it)
        Public mudtT As Data_T
        Public mudtM() As Data_M
        Public mudtMB() As Data_M
        Public mtrnOracle As OracleTransaction

        ' SITZM に保存する明細項目 (列名は型の接頭辞を除いた名前)
        Private Shared ReadOnly mstrM項目() As String = ("intGYO intBGYO intMKUBN lngTANTO intMAKER intBUMON lngJAN intTOKUBAI " &
            "intHAHOU intITAK intTAXKUBN intSIRTAX intPBAISU decKOSU decDKIN decDKINS decDKINN decUKIN decUKINS decUKINN " &
            "decDKEI decDKEIS decDKEIN decUKEI decUKEIS decUKEIN decKKEI decKKEIS decKKEIN decPKEIN decTEIKA intZKOSIN " &
            "intGENKA intPRES strNAME strHINBAN intCOLONO intSIZENO strCOLONAME strSIZENAME intSIZEPAT intKISETU " &
            "intNDATE intNDATE1 intHSDate intHDenp intHGyo intMGyo intHTenpo intHSiire").Split(" "c)
        ' 新商品として SYOHN に書く明細項目
        Private Shared ReadOnly mstr商品項目() As String = ("intMAKER intBUMON intITAK intSIRTAX intPBAISU strHINBAN intCOLONO " &
            "intSIZENO strCOLONAME strSIZENAME intKISETU decDKIN decDKINS decUKIN decUKINS decTEIKA intGENKA intPRES").Split(" "c)
        ' 生きている伝票の条件 (S_DATE, DDATE の 0 は全て)
        Private Const C_WHERE As String = " WHERE KAISYA = :KAISYA AND (S_DATE = :S_DATE OR :S_DATE = 0) AND TENPO = :TENPO" &
            " AND KUBN = :KUBN AND SIIRE = :SIIRE AND (DDATE = :DDATE OR :DDATE = 0) AND DENP = :DENP AND DELDATE IN (0, 99999999)"
        Private Const C_WHERE_SEQ As String = C_WHERE & " AND SEQ = :SEQ"
        ' 明細の完全キー
        Private Const C_WHERE_M As String = " WHERE KAISYA = :KAISYA AND S_DATE = :S_DATE AND TENPO = :TENPO AND KUBN = :KUBN" &
            " AND SIIRE = :SIIRE AND SEQ = :SEQ AND DDATE = :DDATE AND DENP = :DENP"
        ' この伝票の未発行タグ (仕入伝票は DENPNO 36、区分 1)
        Private Const C_WHERE_TAG As String = " WHERE KAISYA = :KAISYA AND S_DATE = :S_DATE AND TENPO = :TENPO AND DENPNO = 36" &
            " AND KUBN = 1 AND SIIRE = :SIIRE AND DENP = :DENP AND SEQ = :SEQ AND HDATE = 0"

        '---------------------------------------------------------------------------
        ' SELECT の結果を表へ (行数、エラーは -1)
        '---------------------------------------------------------------------------
        Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Return fncDataTable(mcnnMate, mobjcommDB, mstrPGMID, strSQL, dtb)
        End Function

        '---------------------------------------------------------------------------
        ' この端末の印刷待ち伝票 (DENPR 1) を印刷済 (0) に
        '---------------------------------------------------------------------------
        Public Function FncSITZ_Update_DENPR(ByVal intTNMTNO As Integer) As Boolean
            Dim strSQL As String = "UPDATE SITZT SET DENPR = 0 WHERE KAISYA = :KAISYA AND TNMTNO = :TNMTNO AND DENPR = 1"
            Try
                fncCmd(mcnnMate, Nothing, strSQL, New Dictionary(Of String, Object) From {
                       {"KAISYA", mintKaisya}, {"TNMTNO", intTNMTNO}}).ExecuteNonQuery()
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, ex)
                Return False
            End Try
        End Function

        '---------------------------------------------------------------------------
        ' 新規登録 (SIRTZSEQ_999 の新しい SEQ、コミットまで)
        '---------------------------------------------------------------------------
        Public Function FncSITZ_Insert_Syori() As Boolean
            mobjcommDB.pfcGetSirtzSEQ_999()
            mtrnOracle = mcnnMate.BeginTransaction()
            If Not fncInsert(mobjcommDB.mintSirtzSEQ_999, True) Then Return False
            mtrnOracle.Commit()
            Return True
        End Function

        '---------------------------------------------------------------------------
        ' 指定の SEQ で登録。開いている mtrnOracle の中で、コミットしない
        '---------------------------------------------------------------------------
        Public Function FncSITZ_Insert_NonCmmit(ByVal intSEQ As Integer) As Boolean
            Return fncInsert(intSEQ, False)
        End Function

        '---------------------------------------------------------------------------
        ' 合計と明細をその場で置き換える
        '---------------------------------------------------------------------------
        Public Function FncSITZ_Update_Syori() As Boolean
            Dim strSQL As String = ""
            mtrnOracle = mcnnMate.BeginTransaction()
            Try
                mudtT.lngTANTO = mlngTANTO
                Dim dic As Dictionary(Of String, Object) = fncAddUdt(New Dictionary(Of String, Object), mudtT, fncAllFields(GetType(Data_T)))
                dic("TNMTNO") = mintTNMTNO
                Dim lstSet As New List(Of String)
                For Each str列 As String In dic.Keys
                    lstSet.Add(str列 & " = :" & str列)
                Next
                strSQL = "UPDATE SITZT SET " & String.Join(", ", lstSet) & C_WHERE_SEQ
                For Each kv As KeyValuePair(Of String, Object) In fncKeyDic()
                    dic(kv.Key) = kv.Value
                Next
                If fncCmd(mcnnMate, mtrnOracle, strSQL, dic).ExecuteNonQuery() <> 1 Then Throw New DataException("no slip")
                strSQL = "DELETE FROM SITZM" & C_WHERE_M
                fncCmd(mcnnMate, mtrnOracle, strSQL, fncKeyDic()).ExecuteNonQuery()
                strSQL = "DELETE FROM TAGTR" & C_WHERE_TAG
                fncCmd(mcnnMate, mtrnOracle, strSQL, fncKeyDic()).ExecuteNonQuery()
                strSQL = ""
                subMeisai(False)
                mtrnOracle.Commit()
                Return True
            Catch ex As Exception
                Return fncFail(strSQL, ex)
            End Try
        End Function

        '---------------------------------------------------------------------------
        ' 削除 (DELDATE = 本日)。発注明細は mudtM(1..mintM_udt_Max) の仕入数と完了日に
        ' blnCommit False: mtrnOracle を開いたままにする
        '---------------------------------------------------------------------------
        Public Function FncSITZ_Delete_Syori(Optional ByVal blnCommit As Boolean = True) As Boolean
            Dim strSQL As String = ""
            mtrnOracle = mcnnMate.BeginTransaction()
            Try
                subHACYM(False)
                strSQL = "DELETE FROM TAGTR" & C_WHERE_TAG
                fncCmd(mcnnMate, mtrnOracle, strSQL, fncKeyDic()).ExecuteNonQuery()
                strSQL = "UPDATE SITZT SET DELDATE = :DELDATE" & C_WHERE_SEQ
                Dim dicKey As Dictionary(Of String, Object) = fncKeyDic()
                dicKey("DELDATE") = CInt(Now.ToString("yyyyMMdd"))
                If fncCmd(mcnnMate, mtrnOracle, strSQL, dicKey).ExecuteNonQuery() <> 1 Then Throw New DataException("no slip")
                If blnCommit Then mtrnOracle.Commit()
                Return True
            Catch ex As Exception
                Return fncFail(strSQL, ex)
            End Try
        End Function

        '---------------------------------------------------------------------------
        ' mudtKey の伝票を mudtT と mudtM(1..n) へ (セット構成行は除く)、n は mintM_Raed_Max
        '---------------------------------------------------------------------------
        Public Function FncSITZ_DATA_Get() As Boolean
            Dim strSQL As String = "SELECT * FROM SITZT" & C_WHERE_SEQ
            Try
                Dim rdr As OracleDataReader = fncCmd(mcnnMate, Nothing, strSQL, fncKeyDic()).ExecuteReader()
                Dim blnFound As Boolean = rdr.Read()
                If blnFound Then mudtT = fncFill(New Data_T, rdr)
                rdr.Close()
                If Not blnFound Then Return False

                strSQL = "SELECT * FROM SITZM" & C_WHERE_M & " AND BGYO = 0 ORDER BY GYO"
                Dim lst As New List(Of Data_M) From {New Data_M}
                rdr = fncCmd(mcnnMate, Nothing, strSQL, fncKeyDic()).ExecuteReader()
                Do While rdr.Read()
                    lst.Add(fncFill(New Data_M, rdr))
                Loop
                rdr.Close()
                mudtM = lst.ToArray()
                mintM_Raed_Max = lst.Count - 1
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, ex)
                Return False
            End Try
        End Function

        '---------------------------------------------------------------------------
        ' mudtKey に合う伝票の SEQ と日付を mudtKey に補う
        '---------------------------------------------------------------------------
        Public Function FncSITZ_SEQ_Get() As Boolean
            Dim strSQL As String = "SELECT SEQ, S_DATE, DDATE FROM SITZT" & C_WHERE & " ORDER BY SEQ DESC"
            Try
                Dim rdr As OracleDataReader = fncCmd(mcnnMate, Nothing, strSQL, fncKeyDic()).ExecuteReader()
                Dim blnFound As Boolean = rdr.Read()
                If blnFound Then
                    mudtKey.intSEQ = CInt(rdr("SEQ"))
                    mudtKey.intS_DATE = CInt(rdr("S_DATE"))
                    mudtKey.intDDATE = CInt(rdr("DDATE"))
                End If
                rdr.Close()
                Return blnFound
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, ex)
                Return False
            End Try
        End Function

        '---------------------------------------------------------------------------
        ' mudtKey に合う生きている伝票の数 (エラーは -1)
        '---------------------------------------------------------------------------
        Public Function FncSITZ_Check_SEQ() As Integer
            Dim strSQL As String = "SELECT COUNT(*) FROM SITZT" & C_WHERE
            Try
                Return CInt(fncCmd(mcnnMate, Nothing, strSQL, fncKeyDic()).ExecuteScalar())
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, ex)
                Return -1
            End Try
        End Function

        ' 伝票 (SITZT) と明細を intSEQ で登録。blnNew: 新規 (取消行の発注明細は触らない)
        Private Function fncInsert(ByVal intSEQ As Integer, ByVal blnNew As Boolean) As Boolean
            Try
                mudtKey.intSEQ = intSEQ
                mudtT.lngTANTO = mlngTANTO
                Dim dic As Dictionary(Of String, Object) = fncAddUdt(fncKeyDic(), mudtT, fncAllFields(GetType(Data_T)))
                dic("TNMTNO") = mintTNMTNO
                dic("DELDATE") = 0
                subInsertRow("SITZT", dic)
                subMeisai(blnNew)
                Return True
            Catch ex As Exception
                Return fncFail("", ex)
            End Try
        End Function

        ' 明細 mudtM(1..mintM_udt_Max) (取消行を除き 1 から番号)、セット構成行、新商品、タグ、発注明細の更新
        Private Sub subMeisai(ByVal blnNew As Boolean)
            Dim intGYO As Integer = 0
            Dim dic As Dictionary(Of String, Object)
            subHACYM(blnNew)
            For i As Integer = 1 To mintM_udt_Max
                Dim udtM As Data_M = mudtM(i)
                If udtM.intchkDelete = 1 Then Continue For

                intGYO += 1
                udtM.intGYO = intGYO
                udtM.intBGYO = 0
                subInsertRow("SITZM", fncAddUdt(fncKeyDic(), udtM, mstrM項目))
                ' セット構成行: 親と同じ行番号、BGYO はセットの行番号
                If mudtMB IsNot Nothing Then
                    For j As Integer = 1 To UBound(mudtMB)
                        If mudtMB(j).intLine = udtM.intLine Then
                            Dim udtB As Data_M = mudtMB(j)
                            udtB.intGYO = intGYO
                            udtB.lngTANTO = udtM.lngTANTO
                            subInsertRow("SITZM", fncAddUdt(fncKeyDic(), udtB, mstrM項目))
                        End If
                    Next
                End If

                ' 発番したばかりのコードは商品マスタへ
                If udtM.intJAN_Flag = 2 Then
                    dic = New Dictionary(Of String, Object) From {
                        {"KAISYA", mintKaisya}, {"TENPO", mudtKey.intTENPO}, {"CD", udtM.lngJAN}, {"NM", udtM.strNAME},
                        {"SIIRE", mudtKey.intSIIRE}, {"SETKUB", 0}, {"SSDATE", udtM.intNDATE}, {"DELDATE", 0}}
                    subInsertRow("SYOHN", fncAddUdt(dic, udtM, mstr商品項目))
                End If

                ' 印刷するタグ
                If udtM.intTAG_Flag = 2 Then
                    dic = fncKeyDic()
                    dic.Remove("DDATE")
                    dic("DENPNO") = 36 : dic("KUBN") = 1 : dic("GYO") = intGYO : dic("MGYO") = 0 : dic("JAN") = udtM.lngJAN
                    dic("LABELNO") = udtM.intLABELNO : dic("KOSU") = udtM.decTAGKOSU : dic("CM1") = udtM.intCM1
                    dic("CM2") = udtM.intCM2 : dic("TEIKA") = udtM.decTAGTEIKA : dic("HDATE") = 0
                    subInsertRow("TAGTR", dic)
                End If
            Next
        End Sub

        ' 発注明細: mudtM(1..mintM_udt_Max) の仕入数と完了日、仕入日と仕入伝票は 0 でなければ (blnNew: 取消行は除く)
        Private Sub subHACYM(ByVal blnNew As Boolean)
            For i As Integer = 1 To mintM_udt_Max
                Dim udtM As Data_M = mudtM(i)
                If udtM.intHDenp = 0 Or (blnNew And udtM.intchkDelete = 1) Then Continue For
                Dim dic As New Dictionary(Of String, Object) From {
                    {"SIKOSU", udtM.intHSIKosu}, {"SIENDDATE", udtM.intHSIENDDate}, {"SIDATE", udtM.intHSIDate},
                    {"SIDENP", udtM.intHSIDenp}, {"KAISYA", mintKaisya}, {"S_DATE", udtM.intHSDate},
                    {"TENPO", udtM.intHTenpo}, {"SIIRE", udtM.intHSiire}, {"DENP", udtM.intHDenp}, {"GYO", udtM.intHGyo}}
                fncCmd(mcnnMate, mtrnOracle, "UPDATE HACYM SET SIKOSU = :SIKOSU, SIENDDATE = :SIENDDATE" &
                    ", SIDATE = CASE WHEN :SIDATE = 0 THEN SIDATE ELSE :SIDATE END" &
                    ", SIDENP = CASE WHEN :SIDENP = 0 THEN SIDENP ELSE :SIDENP END" &
                    " WHERE KAISYA = :KAISYA AND S_DATE = :S_DATE AND TENPO = :TENPO AND KUBN = 1" &
                    " AND SIIRE = :SIIRE AND DENP = :DENP AND GYO = :GYO", dic).ExecuteNonQuery()
            Next
        End Sub

        ' キーの列と値 (fncCmd は SQL にある名前だけをバインドする)
        Private Function fncKeyDic() As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object) From {
                {"KAISYA", mintKaisya}, {"S_DATE", mudtKey.intS_DATE}, {"TENPO", mudtKey.intTENPO}, {"KUBN", mudtKey.intKUBN},
                {"SIIRE", mudtKey.intSIIRE}, {"SEQ", mudtKey.intSEQ}, {"DDATE", mudtKey.intDDATE}, {"DENP", mudtKey.intDENP}}
        End Function

        Private Sub subInsertRow(ByVal strTable As String, ByVal dic As Dictionary(Of String, Object))
            Dim strSQL As String = "INSERT INTO " & strTable & " (" & String.Join(", ", dic.Keys) & ") VALUES (:" & String.Join(", :", dic.Keys) & ")"
            Try
                fncCmd(mcnnMate, mtrnOracle, strSQL, dic).ExecuteNonQuery()
            Catch ex As Exception
                Throw New DataException(strSQL, ex)
            End Try
        End Sub

        ' 失敗: ログを書き、ロールバックして False
        Private Function fncFail(ByVal strSQL As String, ByVal ex As Exception) As Boolean
            If strSQL = "" Then strSQL = ex.Message
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, ex)
            Try
                mtrnOracle.Rollback()
            Catch
            End Try
            Return False
        End Function
    End Class

    ''' <summary>ClsSITZ と ClsHACY 共通の SQL 下請け (列名は項目名から型の接頭辞を除いたもの)</summary>
    Friend Module modSITZ共通
        Friend Function fncAllFields(ByVal typ As Type) As String()
            Return typ.GetFields().Select(Function(f) f.Name).ToArray()
        End Function

        ' 構造体の項目を列名で辞書へ (Nothing の文字列は空に)
        Friend Function fncAddUdt(ByVal dic As Dictionary(Of String, Object), ByVal objUdt As Object, ByVal strFields() As String) As Dictionary(Of String, Object)
            For Each strField As String In strFields
                Dim obj As Object = objUdt.GetType().GetField(strField).GetValue(objUdt)
                dic(fnc列名(strField)) = If(obj, "")
            Next
            Return dic
        End Function

        ' バインド付きのコマンド
        Friend Function fncCmd(ByVal cnn As OracleConnection, ByVal trn As OracleTransaction, ByVal strSQL As String,
                               ByVal dic As Dictionary(Of String, Object)) As OracleCommand
            Dim cmd As New OracleCommand(strSQL, cnn)
            cmd.Transaction = trn
            For Each kv As KeyValuePair(Of String, Object) In dic
                If System.Text.RegularExpressions.Regex.IsMatch(strSQL, ":" & kv.Key & "\b") Then cmd.Parameters.AddWithValue(kv.Key, kv.Value)
            Next
            Return cmd
        End Function

        ' SELECT の結果で表を埋め直す (行数、エラーはログを書いて -1)
        Friend Function fncDataTable(ByVal cnn As OracleConnection, ByVal objDB As Global.clsCommDB.mclsCommDB,
                                     ByVal strPGMID As String, ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Try
                dtb.Clear()
                Dim rdr As OracleDataReader = New OracleCommand(strSQL, cnn).ExecuteReader()
                dtb.Load(rdr)
                rdr.Close()
                Return dtb.Rows.Count
            Catch ex As Exception
                objDB.psbログ出力ERR(strPGMID, strSQL, ex)
                Return -1
            End Try
        End Function
    End Module
End Namespace
