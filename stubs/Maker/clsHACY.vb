' Stand-in for the maker's purchase-order class clsHACY.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient
Imports clsSITZ

Namespace Global.clsHACY
    Public Class ClsHACY
        Public Structure Data_Key                          ' (invented name, by analogy with ClsSITZ)
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDENP As Integer
        End Structure
        Public Structure Data_M                            ' (invented name, by analogy with ClsSITZ)
            Public intGYO As Integer
            Public intMGYO As Integer
            Public lngTANTO As Long
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public intTOKUBAI As Integer
            Public intHAHOU As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public decKOSU As Decimal
            Public decSIKOSU As Decimal
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public strHINBAN As String
            Public intCOLONO As Integer
            Public intSIZENO As Integer
            Public intKISETU As Integer
            Public intNDATE As Integer
            Public intNDATE1 As Integer
            Public strCOLONAME As String
            Public strSIZENAME As String
            Public intSIZEPAT As Integer
            Public intSIDATE As Integer
            Public intSIDENP As Integer
            Public intSIENDDATE As Integer
            Public intGENKA As Integer
            Public intPRES As Integer
            Public intLABELNO As Integer
            Public strMEMO1 As String
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintM_Raed_Max As Integer
        Public mudtKey As Data_Key                         ' must be a field (members are assigned through it)
        Public mudtM() As Data_M

        ' 発注の条件: 日付・店舗・仕入先の 0 は全て、行 0 は未完了の全行。見出しが削除されていないもの
        Private Const C_WHERE As String = " WHERE M.KAISYA = :KAISYA AND (M.S_DATE = :S_DATE OR :S_DATE = 0)" &
            " AND (M.TENPO = :TENPO OR :TENPO = 0) AND M.KUBN = :KUBN AND (M.SIIRE = :SIIRE OR :SIIRE = 0) AND M.DENP = :DENP" &
            " AND (M.GYO = :GYO OR (:GYO = 0 AND M.SIENDDATE = 0)) AND EXISTS (SELECT 1 FROM HACYT T WHERE T.KAISYA = M.KAISYA" &
            " AND T.S_DATE = M.S_DATE AND T.TENPO = M.TENPO AND T.KUBN = M.KUBN AND T.SIIRE = M.SIIRE AND T.DENP = M.DENP AND T.DELDATE = 0)"

        '---------------------------------------------------------------------------
        ' mudtKey の発注の行数
        '---------------------------------------------------------------------------
        Public Function FncHACYU_Check(ByVal blnFlag As Boolean) As Integer
            Dim strSQL As String = "SELECT COUNT(*) FROM HACYM M" & C_WHERE
            Try
                Return CInt(fncCmd(mcnnMate, Nothing, strSQL, fncKeyDic(0)).ExecuteScalar())
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mobjcommDB.mstrPGMID, strSQL, ex)
                Return -1
            End Try
        End Function

        '---------------------------------------------------------------------------
        ' mudtKey の発注を mudtM(1..n) へ (intGYO 0: 未完了の全行、他: その行)
        ' 0 で渡された日付・店舗・仕入先は読んだ発注のものを入れる
        '---------------------------------------------------------------------------
        Public Function FncHACYU_DATA_Get(ByVal intGYO As Integer) As Boolean
            Dim strSQL As String = "SELECT M.* FROM HACYM M" & C_WHERE & " ORDER BY M.S_DATE, M.TENPO, M.SIIRE, M.GYO"
            Try
                Dim lst As New List(Of Data_M) From {New Data_M}
                Dim rdr As OracleDataReader = fncCmd(mcnnMate, Nothing, strSQL, fncKeyDic(intGYO)).ExecuteReader()
                Do While rdr.Read()
                    If lst.Count = 1 Then
                        mudtKey.intS_DATE = CInt(rdr("S_DATE"))
                        mudtKey.intTENPO = CInt(rdr("TENPO"))
                        mudtKey.intSIIRE = CInt(rdr("SIIRE"))
                    End If
                    lst.Add(fncFill(New Data_M, rdr))
                Loop
                rdr.Close()
                mudtM = lst.ToArray()
                mintM_Raed_Max = lst.Count - 1
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mobjcommDB.mstrPGMID, strSQL, ex)
                Return False
            End Try
        End Function

        '---------------------------------------------------------------------------
        ' SELECT の結果を表へ (行数、エラーは -1)
        '---------------------------------------------------------------------------
        Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Return fncDataTable(mcnnMate, mobjcommDB, mobjcommDB.mstrPGMID, strSQL, dtb)
        End Function

        Private Function fncKeyDic(ByVal intGYO As Integer) As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object) From {
                {"KAISYA", mintKaisya}, {"S_DATE", mudtKey.intS_DATE}, {"TENPO", mudtKey.intTENPO}, {"KUBN", mudtKey.intKUBN},
                {"SIIRE", mudtKey.intSIIRE}, {"DENP", mudtKey.intDENP}, {"GYO", intGYO}}
        End Function
    End Class
End Namespace
