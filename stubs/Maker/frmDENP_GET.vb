' Stand-in for the maker's slip look-up dialog frmDENP_GET.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.frmDENP_GET
    ''' <summary>
    ''' 伝票の一覧から１件選ぶ。gintInDenpNo 33（又は gintInMode 0）は発注伝票、それ以外は仕入伝票。
    ''' 条件の 0（伝票日付は 99999999）は指定なし。
    ''' </summary>
    Public Class mFrmDENP_GET
        Inherits frmListGet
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

        Public Sub New()
            MyBase.New("伝票検索", 720, 460)
        End Sub

        ''' <summary>条件で一覧を読んでから開く。</summary>
        Public Shadows Function ShowDialog() As DialogResult
            gblnOutFlag = False
            subListDisp()
            Return MyBase.ShowDialog()
        End Function

        Private Sub subListDisp()
            Dim blnHacy As Boolean = (gintInMode = 0 Or gintInDenpNo = 33)
            Dim strSQL As String
            If blnHacy Then
                ' 発注伝票（明細のある伝票ごと）
                strSQL = "select A.KUBN, A.S_DATE, A.DDATE, A.DENP, A.TENPO, A.SIIRE, 0 as SEQ, A.TANTO, A.MEMO from HACYT A"
            Else
                strSQL = "select A.KUBN, A.S_DATE, A.DDATE, A.DENP, A.TENPO, A.SIIRE, A.SEQ, A.TANTO, A.MEMO from SITZT A"
            End If
            strSQL &= " where A.KAISYA = :KAISYA and NVL(A.DELDATE, 0) in (0, 99999999)"

            Dim cmd As New OracleCommand()
            cmd.Connection = mcnnMate
            cmd.Parameters.AddWithValue("KAISYA", gintInIKaisya)
            ' 0 は指定なし
            Dim strCol() As String = {"KUBN", "S_DATE", "TENPO", "TANTO", "DENP", "SIIRE"}
            Dim lngVal() As Long = {gintIn区分, gintIn処理日付, gintIn店舗, glngIn担当者, gintIn伝票番号, gintIn仕入先}
            For intI As Integer = 0 To strCol.Length - 1
                If lngVal(intI) <> 0 Then
                    strSQL &= " and A." & strCol(intI) & " = :" & strCol(intI)
                    cmd.Parameters.AddWithValue(strCol(intI), lngVal(intI))
                End If
            Next
            If gintIn伝票日付 <> 99999999 Then
                strSQL &= " and A.DDATE = :DDATE"
                cmd.Parameters.AddWithValue("DDATE", gintIn伝票日付)
            End If
            cmd.CommandText = strSQL & " order by A.S_DATE desc, A.DENP desc"

            Dim dtb As New DataTable
            For Each strName As String In New String() {"区分", "処理日付", "伝票日付", "伝票番号", "店舗", "仕入先", "連番", "担当者"}
                dtb.Columns.Add(strName, GetType(Integer))
            Next
            dtb.Columns.Add("備考", GetType(String))
            Dim rdr As OracleDataReader = cmd.ExecuteReader()
            Do While rdr.Read()
                Dim objRow(8) As Object
                For intI As Integer = 0 To 7
                    objRow(intI) = CInt(NVL(rdr(intI), 0))
                Next
                objRow(8) = CStr(NVL(rdr(8), ""))
                dtb.Rows.Add(objRow)
            Loop
            rdr.Close()
            mgrdList.DataSource = dtb
            mgrdList.Columns(8).FillWeight = 200
        End Sub

        Private Function NVL(ByVal objValue As Object, ByVal objNull As Object) As Object
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return objNull
            Return objValue
        End Function

        Protected Overrides Sub subOK(ByVal sender As Object, ByVal e As EventArgs)
            If mgrdList.CurrentRow Is Nothing Then Exit Sub
            With mgrdList.CurrentRow
                gintOut区分 = .Cells(0).Value
                gintOut処理日付 = .Cells(1).Value
                gintOut伝票日付 = .Cells(2).Value
                gintOut伝票番号 = .Cells(3).Value
                gintOut店舗 = .Cells(4).Value
                gintOut仕入先 = .Cells(5).Value
                gintOut連番 = .Cells(6).Value
            End With
            gblnOutFlag = True
            Me.DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
