' Stand-in for the maker's master look-up dialog frmMASTER_GET.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.frmMASTER_GET
    ''' <summary>
    ''' コードと名称の一覧から１件選ぶ。mintInMaster 3:店舗 5:部門 8:仕入先 9:メーカー 14:担当者
    ''' 13:その他名（主キー mintInMasterSub の SUB 一覧）。Cond1/Cond2 はコードの範囲。
    ''' </summary>
    Public Class mfrmMASTER_GET
        Inherits frmListGet
        Public mcnnMate As OracleConnection
        Public mobjCmn As Global.clsCommDB.mclsCommDB
        ' 画面表示順（0:コード順 それ以外:名称順）。fncInitDB が Version 2.0 以上のときに渡す
        Public intDispSort_03 As Integer
        Public intDispSort_07 As Integer
        Public intDispSort_06 As Integer
        Public intDispSort_05 As Integer
        Public intDispSort_08 As Integer
        Public intDispSort_09 As Integer
        Public intDispSort_14 As Integer
        Public intDispSort_22 As Integer
        Public intDispSort_23 As Integer
        Public intDispSort_1308 As Integer
        Public intDispSort_1306 As Integer
        Public intDispSort_1303 As Integer
        Public intDispSort_10 As Integer
        Public intDispSort_04 As Integer
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        Public mintInMaster As Integer
        Public mintInMasterSub As Integer
        Public mintInKaisya As Integer
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long
        Public mstrOutNM As String

        Private mpnlCond As New Panel
        Private mlblCond(1) As Label
        Private mtxtFrom(1) As TextBox
        Private mtxtTo(1) As TextBox

        Public Sub New()
            MyBase.New("マスタ参照", 420, 475)
            ' 範囲条件（Cond1/Cond2）
            mpnlCond.Dock = DockStyle.Top
            mpnlCond.Height = 56
            Dim btnFind As New Button With {.Text = "検索", .Location = New Point(320, 4), .Size = New Size(70, 23)}
            AddHandler btnFind.Click, Sub() subListDisp()
            mpnlCond.Controls.Add(btnFind)
            For intI As Integer = 0 To 1
                mlblCond(intI) = New Label With {.Location = New Point(8, 8 + intI * 26), .AutoSize = True}
                mtxtFrom(intI) = New TextBox With {.Location = New Point(90, 4 + intI * 26), .Width = 90}
                mtxtTo(intI) = New TextBox With {.Location = New Point(210, 4 + intI * 26), .Width = 90}
                mpnlCond.Controls.AddRange(New Control() {mlblCond(intI), mtxtFrom(intI), mtxtTo(intI), _
                    New Label With {.Text = "～", .Location = New Point(186, 8 + intI * 26), .AutoSize = True}})
            Next

            Me.Controls.Add(mpnlCond)
        End Sub

        ''' <summary>条件を画面にセットし一覧を読んでから開く。</summary>
        Public Shadows Function ShowDialog() As DialogResult
            mblnOutFlag = False
            mlngOutCD = 0
            mstrOutNM = ""
            mlblCond(0).Text = mstrInCond1_Name
            mtxtFrom(0).Text = mlngInCond1_From.ToString
            mtxtTo(0).Text = mlngInCond1_To.ToString
            mlblCond(1).Text = mstrInCond2_Name
            mtxtFrom(1).Text = mlngInCond2_From.ToString
            mtxtTo(1).Text = mlngInCond2_To.ToString
            mpnlCond.Visible = mblnInCond1_Flag
            mpnlCond.Height = IIf(mblnInCond2_Flag, 56, 30)
            subListDisp()
            Return MyBase.ShowDialog()
        End Function

        Private Sub subListDisp()
            Dim strTable As String
            Dim strCD As String = "CD"
            Dim intSort As Integer
            Select Case mintInMaster
                Case 3 : strTable = "TENPO" : intSort = intDispSort_03
                Case 5 : strTable = "BUMON" : intSort = intDispSort_05
                Case 8 : strTable = "SIIRE" : intSort = intDispSort_08
                Case 9 : strTable = "MAKER" : intSort = intDispSort_09
                Case 14 : strTable = "TANTO" : intSort = intDispSort_14
                Case Else
                    strTable = "SNAME" : strCD = "SUB"
                    Select Case mintInMasterSub
                        Case 3 : intSort = intDispSort_1303
                        Case 6 : intSort = intDispSort_1306
                        Case 8 : intSort = intDispSort_1308
                    End Select
            End Select

            Dim strSQL As String = "select " & strCD & " as CD, NVL(NM, ' ') as NM from " & strTable _
                                 & " where KAISYA = :KAISYA"
            Dim cmd As New OracleCommand()
            cmd.Connection = mcnnMate
            cmd.Parameters.AddWithValue("KAISYA", mintInKaisya)
            If strTable = "SNAME" Then
                strSQL &= " and MAIN = :MAIN"
                cmd.Parameters.AddWithValue("MAIN", mintInMasterSub)
            End If
            For intI As Integer = 0 To 1
                If IIf(intI = 0, mblnInCond1_Flag, mblnInCond2_Flag) Then
                    strSQL &= " and " & strCD & " between :FROM" & intI & " and :TO" & intI
                    cmd.Parameters.AddWithValue("FROM" & intI, Val(mtxtFrom(intI).Text))
                    cmd.Parameters.AddWithValue("TO" & intI, Val(mtxtTo(intI).Text))
                End If
            Next
            cmd.CommandText = strSQL & IIf(intSort = 0, " order by CD", " order by NM, CD")

            Dim dtb As New DataTable
            dtb.Columns.Add("コード", GetType(Long))
            dtb.Columns.Add("名称", GetType(String))
            Dim rdr As OracleDataReader = cmd.ExecuteReader()
            Do While rdr.Read()
                dtb.Rows.Add(CLng(rdr("CD")), CStr(rdr("NM")))
            Loop
            rdr.Close()
            mgrdList.DataSource = dtb
        End Sub

        Protected Overrides Sub subOK(ByVal sender As Object, ByVal e As EventArgs)
            If mgrdList.CurrentRow Is Nothing Then Exit Sub
            mlngOutCD = CLng(mgrdList.CurrentRow.Cells(0).Value)
            mstrOutNM = CStr(mgrdList.CurrentRow.Cells(1).Value)
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
