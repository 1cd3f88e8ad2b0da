' Stand-in for the maker's product search dialog frmMT2_SYOHN_GET.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.frmMT2_SYOHN_GET
    ''' <summary>
    ''' 商品検索。会社・店舗（ロック時は 0）の商品を品番・名称で絞り込み、JAN を選ぶ。
    ''' mblnMultiSelect のときは選んだ全行を mlstOutCD に返す。
    ''' </summary>
    Public Class mFrmMT2_SYOHN_GET
        Inherits frmListGet
        Public mcnnMate As OracleConnection
        Public mobjCmn As Global.clsCommDB.mclsCommDB
        Public mintInKaisya As Integer
        Public mintInTenpo As Integer
        Public mblnInColorNameType As Boolean       ' True:カラー名称 False:カラーコード
        Public mblnInSizeNameType As Boolean        ' True:サイズ名称 False:サイズコード
        Public mbln初期表示 As Boolean               ' True:開いた時に全件表示
        Public mblnMultiSelect As Boolean
        Public mblnOutFlag As Boolean
        Public mlstOutCD As List(Of Long)
        Public mlngOutCD As Long

        Private mtxtHinban As New TextBox With {.Location = New Point(50, 6), .Width = 120}
        Private mtxtName As New TextBox With {.Location = New Point(220, 6), .Width = 160}

        Public Sub New()
            MyBase.New("商品検索", 820, 500)
            Dim pnlCond As New Panel With {.Dock = DockStyle.Top, .Height = 32}
            Dim btnFind As New Button With {.Text = "検索", .Location = New Point(390, 5), .Size = New Size(70, 23)}
            AddHandler btnFind.Click, Sub() subListDisp()
            pnlCond.Controls.AddRange(New Control() {mtxtHinban, mtxtName, btnFind, _
                New Label With {.Text = "品番", .Location = New Point(8, 10), .AutoSize = True}, _
                New Label With {.Text = "名称", .Location = New Point(180, 10), .AutoSize = True}})
            Me.AcceptButton = btnFind

            Me.Controls.Add(pnlCond)
        End Sub

        ''' <summary>前回の結果を消し、初期表示のときは一覧を読んでから開く。</summary>
        Public Shadows Function ShowDialog() As DialogResult
            mblnOutFlag = False
            mlngOutCD = 0
            mlstOutCD = New List(Of Long)
            mgrdList.MultiSelect = mblnMultiSelect
            mgrdList.DataSource = Nothing
            If mbln初期表示 Then subListDisp()
            Return MyBase.ShowDialog()
        End Function

        Private Sub subListDisp()
            Dim strSQL As String = "select CD, NVL(HINBAN, ' ') as HINBAN, NVL(NM, ' ') as NM, NVL(MAKER, 0) as MAKER" _
                & ", NVL(BUMON, 0) as BUMON" _
                & IIf(mblnInColorNameType, ", NVL(COLOR, ' ')", ", NVL(COLONO, 0)") & " as COLOR" _
                & IIf(mblnInSizeNameType, ", NVL(SSIZE, ' ')", ", NVL(SIZENO, 0)") & " as SSIZE" _
                & ", NVL(TEIKA, 0) as TEIKA, NVL(DKIN, 0) as DKIN" _
                & " from SYOHN where KAISYA = :KAISYA and TENPO = :TENPO and DELDATE = 0" _
                & " and HINBAN like :HINBAN and NM like :NM order by HINBAN, CD"
            Dim cmd As New OracleCommand(strSQL, mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintInKaisya)
            cmd.Parameters.AddWithValue("TENPO", mintInTenpo)
            cmd.Parameters.AddWithValue("HINBAN", mtxtHinban.Text.Trim & "%")
            cmd.Parameters.AddWithValue("NM", "%" & mtxtName.Text.Trim & "%")

            Dim dtb As New DataTable
            dtb.Columns.Add("JAN", GetType(Long))
            For Each strName As String In New String() {"品番", "名称", "メーカー", "部門", "カラー", "サイズ", "上代", "下代"}
                dtb.Columns.Add(strName)
            Next
            Dim rdr As OracleDataReader = cmd.ExecuteReader()
            Do While rdr.Read()
                dtb.Rows.Add(CLng(rdr("CD")), rdr("HINBAN"), rdr("NM"), rdr("MAKER"), rdr("BUMON"), _
                             rdr("COLOR"), rdr("SSIZE"), rdr("TEIKA"), rdr("DKIN"))
            Loop
            rdr.Close()
            mgrdList.DataSource = dtb
            mgrdList.Columns(0).FillWeight = 150
            mgrdList.Columns(2).FillWeight = 300
        End Sub

        Protected Overrides Sub subOK(ByVal sender As Object, ByVal e As EventArgs)
            mlstOutCD = New List(Of Long)
            If mblnMultiSelect Then
                ' 画面の並び順で返す
                For Each objRow As DataGridViewRow In mgrdList.Rows
                    If objRow.Selected Then mlstOutCD.Add(CLng(objRow.Cells(0).Value))
                Next
            ElseIf mgrdList.CurrentRow IsNot Nothing Then
                mlstOutCD.Add(CLng(mgrdList.CurrentRow.Cells(0).Value))
            End If
            If mlstOutCD.Count = 0 Then Exit Sub
            mlngOutCD = mlstOutCD(0)
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
