Option Strict Off
Option Explicit On

''' <summary>
''' 起動・新規伝票・発注からの新規伝票・新規伝票の拒否・中止と終了を、店員の操作どおり画面から通す。
''' 見出しは入力してキーを押し、明細はグリッドの入力 TextBox へキーを送り、ファンクションキーは CntFP から押す。
''' </summary>
Public Class JobEntryTests
    Inherits FormTest

    ''' <summary>
    ''' DoEvents after the key lets messages posted by the handler run before the test asserts.
    ''' </summary>
    Private Sub subF(intKey As Integer)
        mfrm.CntFP.cntFkey_Down_Chk(intKey)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub 起動すると見出しとファンクションキーが出て_未登録の担当者は参照で選び直す()
        Dim strHead() As String = mfrm.CntHP.Controls.OfType(Of Label).Select(Function(l) l.Text).ToArray
        ' The header labels are checked in order. Indexes 8 and 9 hold the staff code and name,
        ' the same slots read later through mcntHP_NAME.
        Assert.Equal({"仕入 入力", "SAMPLE_APP", "Ver " & mfrm.ProductVersion, "店舗番号:", "1", "端末番号:", "1", "担当者:", "1", "山田　太郎"}, strHead)
        Assert.Equal("MT0322仕入入力", mfrm.Text)
        Assert.Equal("F1" & vbCrLf & "終了", mfrm.CntFP.Controls.OfType(Of Button).First.Text)
        ' At start, F1 (end) is enabled and F12 (execute) is not.
        Assert.Equal({True, False}, {mfrm.CntFP.mcntFPintF_FUNC(PF1), mfrm.CntFP.mcntFPintF_FUNC(PF12)})

        '設定の担当者 99 は未登録：担当者参照で 1 を選ぶ
        Dim strIni As String = IO.Path.Combine(Application.StartupPath, "INI", "共通設定.xml")
        ' The match includes the closing "<", so only a staff value of exactly 1 is changed, and
        ' values such as 10 or 12 are not.
        IO.File.WriteAllText(strIni, IO.File.ReadAllText(strIni).Replace("<Xml担当者>1<", "<Xml担当者>99<"))
        subAnswer(Of frmMASTER_GET.mfrmMASTER_GET)(Sub(frm)
                                                    Dim grd As DataGridView = frm.Controls.OfType(Of DataGridView).First
                                                    grd.CurrentCell = grd.Rows(0).Cells(0)
                                                    frm.Controls.OfType(Of Panel).First.Controls.OfType(Of Button).First.PerformClick()    'OK
                                                End Sub)
        ' A second form reads the edited settings. Staff 99 is unknown, so the reference dialog
        ' answered above picks row 0, which is staff 1.
        Using frm As New frmMT0322
            frm.Show()
            Application.DoEvents()
            Assert.Equal("1", frm.CntHP.mcntHP_NAME(8))
            Assert.Equal("山田　太郎", frm.CntHP.mcntHP_NAME(9))
        End Using
        Assert.Empty(mlstMsg)
    End Sub

    <Fact>
    Public Sub 処理店舗の設定があると店舗はその店舗に固定され_F3の後も変わらない()
        TestEnv.Insert("TENPO", "KAISYA, CD, NM", 1, 2, "支店")
        Dim strIni As String = IO.Path.Combine(Application.StartupPath, "INI", "共通設定.xml")
        IO.File.WriteAllText(strIni, IO.File.ReadAllText(strIni).Replace("<Xml処理店舗>1<", "<Xml処理店舗>2<"))
        Using frm As New frmMT0322
            frm.Show()
            Application.DoEvents()
            Assert.Equal({"2", "支店"}, {frm.txtTenpo.Text, frm.lblTenpoNM.Text})
            ' The fixed store disables txtTenpo, and the reset by F3 keeps store 2 and its name.
            Assert.False(frm.txtTenpo.Enabled)
            frm.CntFP.cntFkey_Down_Chk(PF3)
            Application.DoEvents()
            Assert.Equal({"2", "支店"}, {frm.txtTenpo.Text, frm.lblTenpoNM.Text})
        End Using
        Assert.Empty(mlstMsg)
    End Sub

    <Fact>
    Public Sub 新規伝票はJANの行と新しい商品の行を合計しF12で登録する()
        ' The memo is typed before the header so that it is saved as the slip's MEMO.
        subType(mfrm.txtBiko, "初回入荷")
        subHead()
        Assert.Same(mfrm.mrsMEISAI, mfrm.ActiveControl)
        Dim lngDenp As Long = CLng(mfrm.txtDenp.Text)
        Dim grd As Control = mfrm.mrsMEISAI
        subType(grd, "4901234567894")
        subType(grd, "2")                               '数量で次の "*" 行ができる
        mfrm.mrsMEISAI.ActiveCellKey = "TAG"            'TAG をクリックして入力
        subType(grd, "1")
        mfrm.mrsMEISAI.ActiveMRowIndex = 1              '次の行の JAN をクリック
        mfrm.mrsMEISAI.ActiveCellKey = "JAN"
        'JAN なし・メーカー・品番・部門・商品名・カラー・サイズ・定価・数量・原単価・売単価・税込売単価・季節・TAG
        For Each strValue As String In {"0", "1", "NP-1", "10", "新商品", "1", "2", "2000", "3", "800", "2000", Nothing, "1", "1"}
            subType(grd, strValue)
        Next
        ' The totals are 2 + 3 = 5 units and a cost of 2 × 1500 + 3 × 800 = 5400.
        Assert.Equal("5", mfrm.lblTkosu.Text)
        Assert.Equal("5,400", mfrm.lblTDkei.Text)
        Assert.Empty(mlstMsg)

        subF(PF12)
        Assert.Empty(mlstMsg)
        ' Both lines are stored, the second under a newly made JAN.
        Assert.Equal(2L, TestEnv.Scalar("SELECT COUNT(*) FROM SITZM WHERE DENP = :DENP", lngDenp))
        Assert.Equal("5400/初回入荷", TestEnv.Scalar("SELECT TDKEIN || '/' || TRIM(MEMO) FROM SITZT WHERE DENP = :DENP", lngDenp))
        Dim lngJAN As Long = CLng(TestEnv.Scalar("SELECT JAN FROM SITZM WHERE GYO = :GYO AND DENP = :DENP", 2, lngDenp))
        Assert.StartsWith("21", lngJAN.ToString)        '自社 JAN で商品マスタに登録
        Assert.Equal("新商品", TestEnv.Scalar("SELECT NM FROM SYOHN WHERE CD = :CD", lngJAN))
        Assert.Equal("", mfrm.txtDenp.Text)            '画面は次の伝票へ
    End Sub

    <Fact>
    Public Sub 発注伝票番号で読んだ明細をF12で登録すると発注明細に仕入数と完了日が入る()
        ' This is order slip 77 for supplier 1, with one line of 4 units of the seed product.
        TestEnv.Insert("HACYT", "KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, TANTO", 1, 20260105, 1, 1, 1, 77, 1)
        TestEnv.Insert("HACYM", "KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, GYO, TANTO, MAKER, BUMON, JAN, KOSU, DKIN, DKINS, UKIN, UKINS",
                       1, 20260105, 1, 1, 1, 77, 1, 1, 1, 10, 4901234567894, 4, 1500, 1650, 3900, 4290)
        subType(mfrm.txtH_Denp, "77")
        ' Reading the order number fills the supplier and the line count before any slip number is
        ' given.
        Assert.Equal({"4", "1", "東京衣料"}, {mfrm.lblTkosu.Text, mfrm.txtSiire.Text, mfrm.lblSiireNM.Text})
        subType(mfrm.txtDenp, "")                       '伝票番号は空白で Enter（自動採番）
        subF(PF12)
        Assert.Empty(mlstMsg)
        ' Saving writes the received count of 4 and today's date, as yyyyMMdd, into the order
        ' line.
        Assert.Equal("4/" & Format(Today, "yyyyMMdd"), CStr(TestEnv.Scalar("SELECT SIKOSU || '/' || SIENDDATE FROM HACYM WHERE DENP = :DENP", 77)))
    End Sub

    <Fact>
    Public Sub 新規伝票はロック日以前の処理日付と既にある伝票番号を拒む()
        'SYSTM のロック日 2025/03/31 以前の処理日付：メッセージを出して処理日付に留まる
        subType(mfrm.txtSDate, "20250331")
        ' The lock date itself is refused, as are earlier dates; the next day, 20250401, passes.
        Assert.Equal({"仕入ロック日 2025/03/31 以前は入力出来ません"}, mlstMsg)
        Assert.Same(mfrm.txtSDate, mfrm.ActiveControl)
        mlstMsg.Clear()
        subType(mfrm.txtSDate, "20250401")
        Assert.Empty(mlstMsg)

        '見出しを通った伝票番号 500 を明細の入力中に別の端末が登録した：F12 は拒んで登録しない
        subHead("500")
        subType(mfrm.mrsMEISAI, "4901234567894")
        subType(mfrm.mrsMEISAI, "2")
        ' The header is inserted directly with the screen's DDATE and number 500, as another
        ' terminal would do, after the header check has already passed.
        TestEnv.Insert("SITZT", "KAISYA, S_DATE, TENPO, KUBN, SIIRE, SEQ, DDATE, DENP", 1, 20250401, 1, 1, 1, 99, fncCheck_CInt(mfrm.txtDDate.Text), 500)
        subF(PF12)
        Assert.Equal("既にこの伝票はあります。 処理を中止します。", mlstMsg.Last)     'タグ番号の問いの後
        ' No detail lines were written for number 500.
        Assert.Equal(0L, TestEnv.Scalar("SELECT COUNT(*) FROM SITZM WHERE DENP = :DENP", 500))
    End Sub

    <Fact>
    Public Sub F3は入力を中止して画面を戻し_F1は担当者を設定に書いて接続を閉じる()
        subHead()
        subType(mfrm.mrsMEISAI, "4901234567894")
        subF(PF3)
        ' F3 clears the supplier, the slip number and all detail rows, and enables the supplier
        ' field again.
        Assert.Equal({"", "", "0"}, {mfrm.txtSiire.Text, mfrm.txtDenp.Text, CStr(mfrm.mrsMEISAI.MaxMRows)})
        Assert.True(mfrm.txtSiire.Enabled)

        TestEnv.Insert("TANTO", "KAISYA, CD, NM, PASSWORD, TLEVEL", 1, 7, "鈴木", 0, 9)
        glngIni担当者 = 7                                 '担当者変更（F13）の後
        ' F1 writes the current staff code, 7, into the settings file and hides the form.
        subF(PF1)
        Assert.False(mfrm.Visible)
        Dim strIni As String = IO.Path.Combine(Application.StartupPath, "INI", "共通設定.xml")
        Assert.Contains("<Xml担当者>7<", IO.File.ReadAllText(strIni))
        Assert.Equal(ConnectionState.Open, gobjCommDB.mcnnMate.State)     'Main が開いた接続はそのまま

        '画面が自分で開いた接続は F1 で閉じる
        gobjCommDB.mcnnMate.Close()
        ' With the connection closed first, the form opens its own, and F1 then closes that
        ' connection.
        Using frm As New frmMT0322
            frm.Show()
            Application.DoEvents()
            Assert.Equal(ConnectionState.Open, gobjCommDB.mcnnMate.State)
            frm.CntFP.cntFkey_Down_Chk(PF1)
        End Using
        Assert.Equal(ConnectionState.Closed, gobjCommDB.mcnnMate.State)
        Assert.Empty(mlstMsg)
    End Sub
End Class
